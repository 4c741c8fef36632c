' Wraps one remote Exchange management PowerShell session and runs provisioning cmdlets through
' it: mailbox, contact, mail user and group enable/set calls, mailbox permissions, throttling
' policies, server listing and address list updates. The constructor checks the URL and
' credentials, then SetupRunSpace opens a single Kerberos WSMan runspace that stays open until
' Dispose closes it. Each public command method builds a short-lived PowerShell pipeline on that
' shared runspace, adds one cmdlet with its parameters, invokes it and disposes it. Before doing
' so, the command methods read the UseAdServerSettingsEntireForest app setting and, when it is
' true, first call SetRecipeintScopeViewEntireForest, aborting if that fails. Results come back as
' a Boolean or the raw output collection, with error text reported through a ByRef Errors string
' in most paths rather than as exceptions.
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions
Imports System.Linq
Imports System.DirectoryServices
Imports Ellerix.Migration.Staging
Imports sys = System.Reflection

''' <remarks>Created October 2011.
''' </remarks>
Public Class Exchange2010Administration
    Inherits Object
    Implements IDisposable


    ''' <summary>
    ''' The one remote runspace opened in SetupRunSpace; every PowerShell instance the methods
    ''' create is bound to it, and only Dispose closes it.
    ''' </summary>
    Private _RunSpace As Runspace = Nothing
    Private _RunspaceConfiguration As RunspaceConfiguration = Nothing
    ''' <summary>
    ''' Set to True only after Open succeeds, so SetupRunSpace never opens a second runspace and
    ''' Dispose only closes one that was actually opened.
    ''' </summary>
    Private _RunSpaceEnbaled As Boolean = False
    Private _PSSnapInInfo As PSSnapInInfo = Nothing

    Private Const _ExSnapInConst As String = "Microsoft.Exchange.Management.PowerShell.Admin"
    Private Const _ErrorRecordTypeConst As String = "SYSTEM.MANAGEMENT.AUTOMATION.ERRORRECORD"
    ''' <summary>
    ''' Compared against TypeNames of the first output object; objects returned over a remote
    ''' session are deserialized, so their type names carry the "Deserialized." prefix and must
    ''' match it exactly.
    ''' </summary>
    Private Const _TypeExchangeMailbox As String = "Deserialized.Microsoft.Exchange.Data.Directory.Management.Mailbox"
    Private Const _TypeGAL As String = "DESERIALIZED.MICROSOFT.EXCHANGE.DATA.DIRECTORY.MANAGEMENT.GLOBALADDRESSLIST"
    ''' <summary>
    ''' Substring looked for in the Disable-Mailbox error text; when found,
    ''' RemoveExchangeMailboxFromExistingADUser counts a user without a mailbox as already done.
    ''' </summary>
    Private Const _DisableMailboxErrorUserHasNoMailbox As String = "is not a mailbox user."
    ''' <summary>
    ''' Substring looked for in the Enable-Mailbox error text; when found,
    ''' MailboxEnableExistingADUser switches to reading back and checking the existing mailbox
    ''' instead of failing.
    ''' </summary>
    Private Const _CreateMailboxAlreadyHasMailboxError As String = "is of type UserMailbox. Please make sure that this recipient matches the required recipient type for this task."

    Private _JumpMailboxGUID As String = "D8F392CD-C94B-4a70-8C20-DB6DA2CA8A91"

    ''' <summary>
    ''' Declared without As, so callers get the SwitchParameter boxed as Object; the value is
    ''' created in SetupClass and is the default SwitchParameter until the constructor has run.
    ''' </summary>
    Public ReadOnly Property SwitchParameterFALSE()
        Get
            Return _SwitchParameterFALSE
        End Get
    End Property
    Public ReadOnly Property SwitchParameterTRUE()
        Get
            Return _SwitchParameterTRUE
        End Get
    End Property
    ''' <summary>
    ''' Returns the fixed GUID text held in _JumpMailboxGUID, in its braceless hyphenated form.
    ''' </summary>
    Public ReadOnly Property JumpMailboxGUID() As String
        Get
            Return _JumpMailboxGUID
        End Get
    End Property

    ''' <summary>
    ''' Built once in SetupClass and reused for every switch parameter the methods send, including
    ''' the string markers the Set* methods translate.
    ''' </summary>
    Private _SwitchParameterFALSE As SwitchParameter
    Private _SwitchParameterTRUE As SwitchParameter

    ''' <summary>
    ''' Default message for the unreachable error branch, and also a substring that
    ''' RemoveExchangeMailboxFromExistingADUser treats as success when it appears in the first
    ''' error.
    ''' </summary>
    Private _GeneralError As String = "A general error occured. No error information is available"
    Private _GeneralPipelineError As String = "The call to GetNewCommandLetPipline did not produce an error, however, no pipline object was returned"
    ''' <summary>
    ''' Returned whenever the method's required identity, name or DN argument is empty, not only for
    ''' DN parameters.
    ''' </summary>
    Private _NoDnProvidedError = "You must provided an value for UserDn in order to call this method"
    ''' <summary>
    ''' Returned by UpdateGal when the passed credential has an empty ServerName.
    ''' </summary>
    Private _NoEllerixDomainInfo = "You must provide a valid Ellerix.MMMCommon.DomainObjects.ADEnvironment in order to call the method"
    Private _NoGalObject = "You must provide a valid GAL object in order to call this method"

    ''' <summary>
    ''' Both set once by the constructor before SetupClass runs; SetupRunSpace reads them to build
    ''' the connection and credential.
    ''' </summary>
    Private _RemoteURL As String = String.Empty
    Private _TargetDC As NetCredential = Nothing
    ''' <summary>
    ''' Checked first by SetRecipeintScopeViewEntireForest; when True, the method returns success
    ''' without running Set-AdServerSettings again.
    ''' </summary>
    Private _ViewEntireAlreadyCalled As Boolean = False


    ''' <summary>
    ''' Opens a remote Exchange PowerShell runspace on the given connection URI.
    ''' </summary>
    ''' <param name="liveIdconnectionUri">The URL of the remote computer to manage.</param>
    ''' <param name="DC">The credentials of the target domain controller.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal liveIdconnectionUri As String, ByVal DC As NetCredential)
        ' VB string equality treats Nothing as equal to String.Empty, so a Nothing URL also throws
        ' here; both checks run before any network call is made.
        If liveIdconnectionUri = String.Empty Then
            Throw New NotSupportedException("You must provide a URL for the remote computer you wish to manage")
        End If

        If DC Is Nothing Then
            Throw New NotSupportedException("You must provide a valid Ellerix domain controller object for the target computer you wish to manage")
        End If
        ' Must be assigned before SetupClass, because SetupRunSpace reads both fields to build the
        ' Uri and the PSCredential.
        _RemoteURL = liveIdconnectionUri
        _TargetDC = DC
        ' Any failure opening the runspace propagates out of the constructor, so a constructed
        ' object always has an open runspace.
        SetupClass()
    End Sub
    ''' <summary>
    ''' Executes during the new method. Sets up common objects etc.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupClass()
        Try
            ' Shared True/False switches used by the cmdlet methods and exposed through the
            ' SwitchParameterTRUE and SwitchParameterFALSE properties.
            _SwitchParameterFALSE = New SwitchParameter(False)
            _SwitchParameterTRUE = New SwitchParameter(True)

            ' Guard against opening a runspace twice; on a freshly constructed object the flag is
            ' always False here.
            If _RunSpaceEnbaled = False Then
                SetupRunSpace()
            End If


        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Builds and scope a runspace.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetupRunSpace()
        If _RunSpaceEnbaled = False Then
            Try


                Dim cred As PSCredential = GetPSCredential(_TargetDC)

                ' A malformed URL throws UriFormatException here, which reaches the constructor's
                ' caller through the rethrow below.
                Dim newuri As New Uri(_RemoteURL)

                ' The second argument is the shell URI of the Exchange remote PowerShell endpoint;
                ' without it the session would load the default PowerShell configuration instead
                ' of the Exchange cmdlets.
                Dim ConnectionInfo As New WSManConnectionInfo(newuri, _
                                                                   "http://schemas.microsoft.com/powershell/Microsoft.Exchange", _
                                                                   cred)
                ' Authentication is fixed to Kerberos rather than left to default negotiation, so
                ' the credential's domain must be able to issue a Kerberos ticket for the remote
                ' host.
                ConnectionInfo.AuthenticationMechanism = AuthenticationMechanism.Kerberos
                _RunSpace = RunspaceFactory.CreateRunspace(ConnectionInfo)
                ' Open is synchronous; if it throws, the flag below stays False and the exception
                ' leaves the constructor.
                _RunSpace.Open()
                _RunSpaceEnbaled = True
            Catch ex As Exception
                Throw ex
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Turns on the VieEntireForest Paremter
    ''' </summary>
    ''' <param name="Errors"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetRecipeintScopeViewEntireForest(ByRef Errors As String) As Boolean
        ' Turns on forest-wide recipient scope for the shared session by running
        ' Set-AdServerSettings -ViewEntireForest, returning True on success and the exception text
        ' in Errors on failure.
        Dim bReturn As Boolean = False
        Errors = String.Empty


        ' Short-circuits to success without touching the remote session whenever the flag is
        ' already True.
        If _ViewEntireAlreadyCalled = True Then
            bReturn = True
            GoTo exit_
        End If

        ' Created only after the early exit, so no pipeline is built when the call is skipped;
        ' every path below disposes it.
        Dim shell As PowerShell = PowerShell.Create()
        shell.Runspace = _RunSpace


        Try
            shell.Commands.AddCommand("Set-AdServerSettings")
            ' The setting lives in the remote session, so once it is set it applies to every later
            ' cmdlet run on _RunSpace.
            shell.AddParameter("ViewEntireForest", SwitchParameterTRUE)
        Catch ex As Exception
            Errors = ex.ToString
            bReturn = False
            shell.Dispose()
            GoTo exit_
        End Try

        Try
            ' Only an exception counts as failure here; errors written to the error stream without
            ' throwing are not inspected, and the method still returns True.
            shell.Invoke()
            bReturn = True
        Catch ex As Exception
            Errors = ex.ToString
            bReturn = False
        Finally
            shell.Dispose()
        End Try



' Label shared by the early-success and parameter-failure paths so that all of them return through
' one statement.
exit_:
        Return bReturn
    End Function

    ''' <summary>
    ''' Set Mailbox Permisions that allow Ellerix stagingaccounts to access a UAT\Prod mailbox.
    ''' </summary>
    ''' <param name="userDn">The actual DN of the Prod\UAT Mailbox</param>
    ''' <param name="trustee">The SUID of the Ellerix stagingaccount account that will be performing th operation.</param>
    ''' <param name="Errors">Any error information will be returned in this value</param>
    ''' <returns>Boolean (true for success)</returns>
    ''' <remarks></remarks>
    Public Function AddMailboxPermission(ByVal userDn As String, ByVal trustee As String, ByVal denySwitch As Boolean, ByVal inheritanceType As ActiveDirectorySecurityInheritance, ByRef Errors As String, ByVal ParamArray Permissions() As String) As Boolean
        ' Grants the listed access rights on a mailbox to a trustee through Add-MailboxPermission.
        ' True means Invoke did not throw and the error stream was empty; otherwise Errors holds
        ' the exception text or the first error message.
        Dim bReturn As Boolean = False
        Errors = ""

        Dim shell As PowerShell

        ' Only an empty DN is rejected; trustee and Permissions are passed on unchecked and left
        ' to the cmdlet to validate.
        If userDn = String.Empty Then
            Errors = _NoDnProvidedError
            bReturn = False
            GoTo exit_
        End If


        ' The app setting is read on every call; when it is true and scoping fails, the method
        ' returns before any pipeline is created.
        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                bReturn = False
                GoTo exit_
            End If
        End If

        shell = PowerShell.Create()
        shell.Runspace = _RunSpace

        Try
            shell.Commands.AddCommand("Add-MailboxPermission")
            shell.AddParameter("Identity", userDn)
            shell.AddParameter("User", trustee)
            ' The ParamArray arrives as a string array, so several rights such as "FullAccess" and
            ' "ReadPermission" travel together as one AccessRights value.
            shell.AddParameter("AccessRights", Permissions)
            shell.AddParameter("InheritanceType", inheritanceType)
            ' Deny is always sent explicitly; passing False sends a switch set to false rather
            ' than leaving the parameter out.
            shell.AddParameter("Deny", New SwitchParameter(denySwitch))
        Catch ex As Exception

            Errors = ex.ToString()
            bReturn = False
            GoTo exit_
        End Try

        Try
            ' The Finally disposes the pipeline on both paths, so an exception from Invoke also
            ' returns after cleanup.
            shell.Invoke()
        Catch ex As Exception
            Errors = ex.ToString()
            bReturn = False
            GoTo exit_
        Finally
            shell.Dispose()
        End Try

        ' Non-terminating cmdlet errors do not throw and appear only in Streams.Error; only the
        ' first one's message is copied to Errors, and the rest are dropped.
        If shell.Streams.Error Is Nothing OrElse shell.Streams.Error.Count = 0 Then
            shell.Dispose()
            bReturn = True
        ElseIf Not shell.Streams.Error Is Nothing AndAlso shell.Streams.Error.Count <> 0 Then
            Errors = shell.Streams.Error(0).Exception.Message.ToString
            shell.Dispose()
            bReturn = False
        Else
            Errors = _GeneralError
            shell.Dispose()
            bReturn = False
        End If

exit_:
        Return bReturn
    End Function

    ''' <summary>
    ''' Set Mailbox Permisions that allow Ellerix stagingaccounts to access a UAT\Prod mailbox.
    ''' </summary>
    ''' <param name="userDn">The actual DN of the Prod\UAT Mailbox</param>
    ''' <param name="trustee">The SUID of the Ellerix stagingaccount account that will be performing th operation.</param>
    ''' <param name="denySwitch">if set to <c>true</c> [deny switch].</param>
    ''' <param name="inheritanceType">Type of the inheritance.</param>
    ''' <param name="Errors">The errors.</param>
    ''' <returns></returns>
    Public Function AddMailboxPermission(ByVal userDn As String, ByVal trustee As String, ByVal permissionsAsMask As Integer, ByVal denySwitch As Boolean, ByVal inheritanceType As ActiveDirectorySecurityInheritance, ByRef Errors As String) As Boolean
        ' Same flow as the ParamArray overload, but the rights arrive as one Integer mask; VB
        ' picks this overload whenever an Integer comes third, before the Boolean deny argument.
        Dim bReturn As Boolean = False
        Errors = ""

        Dim shell As PowerShell

        If userDn = String.Empty Then
            Errors = _NoDnProvidedError
            bReturn = False
            GoTo exit_
        End If


        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                bReturn = False
                GoTo exit_
            End If
        End If

        shell = PowerShell.Create()
        shell.Runspace = _RunSpace

        Try
            shell.Commands.AddCommand("Add-MailboxPermission")
            shell.AddParameter("Identity", userDn)
            shell.AddParameter("User", trustee)
            ' The integer is passed through as is, so the remote cmdlet binding decides how the
            ' mask maps onto access rights.
            shell.AddParameter("AccessRights", permissionsAsMask)
            shell.AddParameter("InheritanceType", inheritanceType)
            shell.AddParameter("Deny", New SwitchParameter(denySwitch))

        Catch ex As Exception

            Errors = ex.ToString()
            bReturn = False
            GoTo exit_
        End Try

        Try
            shell.Invoke()
        Catch ex As Exception
            Errors = ex.ToString()
            bReturn = False
            GoTo exit_
        Finally
            shell.Dispose()
        End Try

        If shell.Streams.Error Is Nothing OrElse shell.Streams.Error.Count = 0 Then
            shell.Dispose()
            bReturn = True
        ElseIf Not shell.Streams.Error Is Nothing AndAlso shell.Streams.Error.Count <> 0 Then
            Errors = shell.Streams.Error(0).Exception.Message.ToString
            shell.Dispose()
            bReturn = False
        Else
            Errors = _GeneralError
            shell.Dispose()
            bReturn = False
        End If

exit_:
        Return bReturn
    End Function


    ''' <summary>
    ''' Set Mailbox Permisions that allow Ellerix stagingaccounts to access a UAT\Prod mailbox.
    ''' </summary>
    ''' <param name="UserDN">The actual DN of the Prod\UAT Mailbox</param>
    ''' <param name="STruste">The SUID of the Ellerix stagingaccount account that will be performing th operation.</param>
    ''' <param name="Errors">Any error information will be returned in this value</param>
    ''' <returns>Boolean (true for success)</returns>
    ''' <remarks></remarks>
    Public Function SetMailboxRight_FullAccess(ByVal UserDN As String, ByVal STruste As String, ByRef Errors As String) As Boolean
        ' Grants only FullAccess and sends neither InheritanceType nor Deny, so the cmdlet's own
        ' defaults apply to both; results and errors are reported the same way as in
        ' AddMailboxPermission.
        Dim bReturn As Boolean = False
        Errors = ""

        Dim shell As PowerShell

        ' An empty DN is rejected before the forest-scope step, so that step never runs for a call
        ' that cannot proceed.
        If UserDN = "" Then
            Errors = _NoDnProvidedError
            bReturn = False
            GoTo exit_
        End If

        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                bReturn = False
                GoTo exit_
            End If
        End If

        shell = PowerShell.Create()
        shell.Runspace = _RunSpace

        Try

            shell.Commands.AddCommand("Add-MailboxPermission")
            shell.AddParameter("Identity", UserDN)
            shell.AddParameter("User", STruste)
            ' The right is fixed; other access rights need one of the AddMailboxPermission
            ' overloads.
            shell.AddParameter("AccessRights", "FullAccess")
        Catch ex As Exception

            Errors = ex.ToString()
            bReturn = False
            GoTo exit_
        End Try

        Try
            shell.Invoke()
        Catch ex As Exception
            Errors = ex.ToString()
            bReturn = False
            GoTo exit_
        Finally
            shell.Dispose()
        End Try

        ' Success needs both: no exception from Invoke and no non-terminating errors; the first
        ' error message becomes Errors.
        If shell.Streams.Error Is Nothing OrElse shell.Streams.Error.Count = 0 Then
            shell.Dispose()
            bReturn = True
        ElseIf Not shell.Streams.Error Is Nothing AndAlso shell.Streams.Error.Count <> 0 Then
            Errors = shell.Streams.Error(0).Exception.Message.ToString
            shell.Dispose()
            bReturn = False
        Else
            Errors = _GeneralError
            shell.Dispose()
            bReturn = False
        End If

exit_:
        Return bReturn
    End Function

    ''' <summary>
    ''' Both Migration Manager and live provisioning manager call this method to remove the outlook/live mailbox and proxy attributes.
    ''' meaning it returns he user back to a "normal" ad user account.
    ''' </summary>
    ''' <param name="UserDN">THe DN of the target AD user.</param>
    ''' <param name="Errors">Any error information will be returned in this value</param>
    ''' <returns>Boolean (true for success)</returns>
    ''' <remarks></remarks>
    Public Function RemoveExchangeMailboxFromExistingADUser(ByVal UserDN As String, ByRef Errors As String) As Boolean
        ' Runs Disable-Mailbox to strip the mailbox from an AD user and leave the account itself
        ' in place. It is built to be repeatable: a user that already has no mailbox counts as
        ' success.
        Dim bReturn As Boolean = False
        Errors = ""

        Dim shell As PowerShell

        If UserDN = "" Then
            Errors = _NoDnProvidedError
            bReturn = False
            GoTo exit_
        End If

        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                bReturn = False
                GoTo exit_
            End If
        End If


        shell = PowerShell.Create()
        shell.Runspace = _RunSpace

        Try
            shell.Commands.AddCommand("disable-Mailbox")
            shell.AddParameter("Identity", UserDN)
            ' Passing Confirm as a false switch suppresses the cmdlet's confirmation prompt, which
            ' a remote non-interactive session could not answer.
            shell.AddParameter("Confirm", _SwitchParameterFALSE)
        Catch ex As Exception

            Errors = ex.ToString()
            bReturn = False
            GoTo exit_
        End Try

        Try
            ' Exceptions from Invoke become a False result with the full exception text; only
            ' non-throwing errors reach the checks below.
            shell.Invoke()
        Catch ex As Exception
            Errors = ex.ToString()
            bReturn = False
            GoTo exit_
        Finally
            shell.Dispose()
        End Try

        ' Only the first error is examined: if its message contains either known text, the call
        ' still returns True, so repeated removals on the same user do not fail.
        If Not shell.Streams.Error Is Nothing AndAlso shell.Streams.Error.Count <> 0 Then
            If shell.Streams.Error(0).Exception.Message.Contains(_GeneralError) OrElse shell.Streams.Error(0).Exception.Message.Contains(_DisableMailboxErrorUserHasNoMailbox) Then
                shell.Dispose()
                bReturn = True
            Else
                Errors = shell.Streams.Error(0).Exception.Message.ToString
                shell.Dispose()
                bReturn = False
            End If
        Else
            shell.Dispose()
            bReturn = True
        End If
exit_:
        Return bReturn

    End Function

    ''' <summary>
    ''' Supports the following Exchange2010 Throttling polcy attributes.
    ''' </summary>
    ''' <param name="Identity"></param>
    ''' <param name="Data"></param>
    ''' <param name="Errors"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetThrottlingPolicy(ByVal Identity As String, ByVal Data As Dictionary(Of String, Object), ByRef Errors As String) As Boolean
        ' Applies Set-ThrottlingPolicy to one policy, taking parameter names and values from Data.
        ' True means Invoke did not throw; the error stream is not checked, so non-terminating
        ' errors still return True.
        If String.IsNullOrEmpty(Identity) Then
            Errors = "Identity cannot be null or empty"
            Return False
        End If

        ' A Nothing or empty dictionary is rejected, because the cmdlet would otherwise run with
        ' Identity alone.
        If Data Is Nothing OrElse Data.Count = 0 Then
            Errors = "You must pass a valid Dictionary object with at least one key/Value pair"
            Return False
        End If


        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return False
            End If
        End If

        Dim shell As PowerShell = Nothing

        Try
            shell = PowerShell.Create
            shell.Runspace = _RunSpace
            shell.Commands.AddCommand("Set-ThrottlingPolicy")
            shell.AddParameter("Identity", Identity)

            ' Values that are String, SwitchParameter or Nothing are passed unchanged; anything
            ' else is dropped without an error, so an Integer 10 is skipped while the string "10"
            ' is sent.
            For Each kvp As KeyValuePair(Of String, Object) In Data
                If TypeOf kvp.Value Is String OrElse TypeOf kvp.Value Is SwitchParameter OrElse _
                kvp.Value Is Nothing Then
                    shell.AddParameter(kvp.Key, kvp.Value)
                Else
                    Continue For
                End If

            Next

        Catch ex As Exception
            Errors = ex.ToString()
            Return False
        End Try

        Try
            ' Any exception type ends as False, but only its Message goes into Errors rather than
            ' the full ToString text used for setup failures.
            shell.Invoke()
            Return True

        Catch rex As Management.Automation.RemoteException
            Errors = rex.Message.ToString()
            Return False
        Catch ex As Exception
            Errors = ex.Message.ToString()
            Return False
        Finally
            shell.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Supports the official set-mailbox command with the following fields.
    ''' Initials = Initials
    ''' defaultSmtpAddress = EmailAddresses
    ''' maxReceiveSize = maxReceiveSize
    ''' maxSendSize = maxSendSize
    ''' HiddenFromAddressListsEnabled
    ''' </summary>
    ''' <param name="Identity">Distinguised name of the user.</param>
    ''' <param name="Data">Key  (Value: Mailbox parameter) Data (Mailbox Parameter Value) 
    ''' initials (Initials as string), 
    ''' </param>
    ''' <param name="Errors"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetMailbox(ByVal Identity As String, _
                                       ByVal Data As Dictionary(Of String, Object), _
                                       ByRef Errors As String) As Boolean
        ' Runs Set-Mailbox on Identity with the parameters in Data, translating string markers
        ' into real switch values first. It returns True whenever Invoke does not throw, and the
        ' error stream is not examined.
        If String.IsNullOrEmpty(Identity) Then
            Errors = "Identity cannot be null or empty"
            Return False
        End If

        If Data Is Nothing OrElse Data.Count = 0 Then
            Errors = "You must pass a valid Dictionary object with at least one key/Value pair"
            Return False
        End If

        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return False
            End If
        End If

        Dim shell As PowerShell = Nothing

        Try
            shell = PowerShell.Create
            shell.Runspace = _RunSpace
            shell.Commands.AddCommand("Set-Mailbox")
            shell.AddParameter("Identity", Identity)

            For Each kvp As KeyValuePair(Of String, Object) In Data
                ' Only String and SwitchParameter values are sent; unlike SetThrottlingPolicy, a
                ' Nothing value fails both TypeOf tests and is skipped.
                If TypeOf kvp.Value Is String OrElse TypeOf kvp.Value Is SwitchParameter Then
                    ' Marker strings let a caller whose dictionary values are plain text ask for a
                    ' switch; for example {"HiddenFromAddressListsEnabled",
                    ' "SwitchParameter(True)"} is sent as SwitchParameterTRUE, not as the literal
                    ' text.
                    If TypeOf kvp.Value Is String AndAlso kvp.Value = "SwitchParameter(False)" Then
                        shell.AddParameter(kvp.Key, SwitchParameterFALSE)
                    ElseIf TypeOf kvp.Value Is String AndAlso kvp.Value = "SwitchParameter(True)" Then
                        shell.AddParameter(kvp.Key, SwitchParameterTRUE)
                    Else
                        ' Any other string, and any SwitchParameter the caller built itself, goes
                        ' out unchanged, leaving type conversion to the remote parameter binder.
                        shell.AddParameter(kvp.Key, kvp.Value)
                    End If

                Else
                    Continue For
                End If

            Next

        Catch ex As Exception
            Errors = ex.ToString()
            Return False
        End Try

        Try
            ' Reaching this Return means no exception was thrown; the Finally still disposes the
            ' pipeline after the Return value is set.
            shell.Invoke()
            Return True

        Catch rex As Management.Automation.RemoteException
            Errors = rex.Message.ToString()
            Return False
        Catch ex As Exception
            Errors = ex.Message.ToString()
            Return False
        Finally
            shell.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Supports the official set-MailContact command with the following fields.
    ''' displayName = see comment
    ''' FirstName = Name	(Firstname) 
    ''' WindowsEmailAddress = Userprincipalname
    ''' SamAddress = Samacountname
    ''' MailTip = mailTip
    ''' ExternalEmailAddress = targetAddress
    ''' LegacyExchangeDN = legacyExchangeDN
    ''' DisplayNamePrintableTypeEnum = DisplayNamePrintableTypeEnum
    ''' MacAttachmentFormatEnum = MacAttachmentFormatEnum
    ''' UsePreferMessageFormatEnum = UsePreferMessageFormatEnum
    ''' EmailAddresses = EmailAddresses
    ''' Physical* = physical address fields
    ''' Mobile* = mobile address fields
    ''' TEL* = TEL address fields
    ''' AllowedAttributes = msDS-NonMembers 
    ''' EmailAddressDisplayEnum = EmailAddressDisplayEnum
    ''' HiddenFromAddressListsEnabled  = HiddenFromAddressListsEnabled
    ''' CustomAttribute* = CustomAttribute*
    ''' 
    ''' </summary>
    ''' <param name="Identity">Distinguised name of the user.</param>
    ''' <param name="Data">Key  (Value: Mailbox parameter) Data (Mailbox Parameter Value) 
    ''' initials (Initials as string), 
    ''' </param>
    ''' <param name="Errors"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetMailContact(ByVal Identity As String, _
                                   ByVal Data As Dictionary(Of String, Object), _
                                   ByRef Errors As String) As Boolean
        ' Same validation, forest scoping, marker translation and result rules as SetMailbox,
        ' applied to Set-MailContact.
        If String.IsNullOrEmpty(Identity) Then
            Errors = "Identity cannot be null or empty"
            Return False
        End If

        If Data Is Nothing OrElse Data.Count = 0 Then
            Errors = "You must pass a valid Dictionary object with at least one key/Value pair"
            Return False
        End If


        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return False
            End If
        End If


        Dim shell As PowerShell = Nothing

        Try
            shell = PowerShell.Create
            shell.Runspace = _RunSpace
            shell.Commands.AddCommand("Set-MailContact")
            shell.AddParameter("Identity", Identity)

            For Each kvp As KeyValuePair(Of String, Object) In Data
                If TypeOf kvp.Value Is String OrElse TypeOf kvp.Value Is SwitchParameter Then
                    ' Same switch markers as SetMailbox; a value written as
                    ' "SwitchParameter(False)" becomes the shared false switch.
                    If TypeOf kvp.Value Is String AndAlso kvp.Value = "SwitchParameter(False)" Then
                        shell.AddParameter(kvp.Key, SwitchParameterFALSE)
                    ElseIf TypeOf kvp.Value Is String AndAlso kvp.Value = "SwitchParameter(True)" Then
                        shell.AddParameter(kvp.Key, SwitchParameterTRUE)
                    Else
                        shell.AddParameter(kvp.Key, kvp.Value)
                    End If

                Else
                    Continue For
                End If

            Next

        Catch ex As Exception
            Errors = ex.ToString()
            Return False
        End Try

        Try
            ' Non-terminating errors from Set-MailContact are not examined, so a refused attribute
            ' can still return True.
            shell.Invoke()
            Return True

        Catch rex As Management.Automation.RemoteException
            Errors = rex.Message.ToString()
            Return False
        Catch ex As Exception
            Errors = ex.Message.ToString()
            Return False
        Finally
            shell.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Supports the official set-MailUser command with the following fields.
    ''' displayName = see comment
    ''' FirstName = Name	(Firstname) 
    ''' WindowsEmailAddress = Userprincipalname
    ''' SamAddress = Samacountname
    ''' MailTip = mailTip
    ''' ExternalEmailAddress = targetAddress
    ''' LegacyExchangeDN = legacyExchangeDN
    ''' DisplayNamePrintableTypeEnum = DisplayNamePrintableTypeEnum
    ''' MacAttachmentFormatEnum = MacAttachmentFormatEnum
    ''' UsePreferMessageFormatEnum = UsePreferMessageFormatEnum
    ''' EmailAddresses = EmailAddresses
    ''' Physical* = physical address fields
    ''' Mobile* = mobile address fields
    ''' TEL* = TEL address fields
    ''' AllowedAttributes = msDS-NonMembers 
    ''' EmailAddressDisplayEnum = EmailAddressDisplayEnum
    ''' HiddenFromAddressListsEnabled  = HiddenFromAddressListsEnabled
    ''' CustomAttribute* = CustomAttribute*
    ''' 
    ''' </summary>
    ''' <param name="Identity">Distinguised name of the user.</param>
    ''' <param name="Data">Key  (Value: Mailbox parameter) Data (Mailbox Parameter Value) 
    ''' initials (Initials as string), 
    ''' </param>
    ''' <param name="Errors"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetMailUser(ByVal Identity As String, _
                                   ByVal Data As Dictionary(Of String, Object), _
                                   ByRef Errors As String) As Boolean
        ' Same flow as SetMailbox, applied to Set-MailUser; only String and SwitchParameter values
        ' in Data are sent, and Nothing values are skipped.
        If String.IsNullOrEmpty(Identity) Then
            Errors = "Identity cannot be null or empty"
            Return False
        End If

        If Data Is Nothing OrElse Data.Count = 0 Then
            Errors = "You must pass a valid Dictionary object with at least one key/Value pair"
            Return False
        End If

        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return False
            End If
        End If

        Dim shell As PowerShell = Nothing

        Try
            shell = PowerShell.Create
            shell.Runspace = _RunSpace
            shell.Commands.AddCommand("Set-MailUser")
            shell.AddParameter("Identity", Identity)

            For Each kvp As KeyValuePair(Of String, Object) In Data
                If TypeOf kvp.Value Is String OrElse TypeOf kvp.Value Is SwitchParameter Then
                    ' Marker strings map to the shared switches; every other string is sent as
                    ' text.
                    If TypeOf kvp.Value Is String AndAlso kvp.Value = "SwitchParameter(False)" Then
                        shell.AddParameter(kvp.Key, SwitchParameterFALSE)
                    ElseIf TypeOf kvp.Value Is String AndAlso kvp.Value = "SwitchParameter(True)" Then
                        shell.AddParameter(kvp.Key, SwitchParameterTRUE)
                    Else
                        shell.AddParameter(kvp.Key, kvp.Value)
                    End If

                Else
                    Continue For
                End If

            Next

        Catch ex As Exception
            Errors = ex.ToString()
            Return False
        End Try

        Try
            shell.Invoke()
            Return True

        Catch rex As Management.Automation.RemoteException
            Errors = rex.Message.ToString()
            Return False
        Catch ex As Exception
            Errors = ex.Message.ToString()
            Return False
        Finally
            shell.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Supports the official set-DistributionGroup command with the following fields.
    ''' AlliasNickName = MailNickName
    ''' GroupTypeFlagsEnum = GroupTypeFlagsEnum
    ''' DisplayName = Samacountname
    ''' ManagedBy = manager
    ''' PrimarySMTPAddress = UserPrincipalName
    ''' SamAccountName = SamAccountName
    ''' TrustedForDelegation = TrustedForDelegation
    ''' AllowedAttributes = msDS-NonMembers 
    ''' </summary>
    ''' <param name="Identity">Distinguised name of the user.</param>
    ''' <param name="Data">Key  (Value: Mailbox parameter) Data (Mailbox Parameter Value) 
    ''' initials (Initials as string), 
    ''' </param>
    ''' <param name="Errors"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetDistributionGroup(ByVal Identity As String, _
                                   ByVal Data As Dictionary(Of String, Object), _
                                   ByRef Errors As String) As Boolean
        ' Same flow as SetMailbox, applied to Set-DistributionGroup; True only means that Invoke
        ' raised no exception.
        If String.IsNullOrEmpty(Identity) Then
            Errors = "Identity cannot be null or empty"
            Return False
        End If

        If Data Is Nothing OrElse Data.Count = 0 Then
            Errors = "You must pass a valid Dictionary object with at least one key/Value pair"
            Return False
        End If

        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return False
            End If
        End If

        Dim shell As PowerShell = Nothing

        Try
            shell = PowerShell.Create
            shell.Runspace = _RunSpace
            shell.Commands.AddCommand("Set-DistributionGroup")
            shell.AddParameter("Identity", Identity)

            For Each kvp As KeyValuePair(Of String, Object) In Data
                ' Values of any type other than String or SwitchParameter, including Nothing, are
                ' skipped without being reported.
                If TypeOf kvp.Value Is String OrElse TypeOf kvp.Value Is SwitchParameter Then
                    If TypeOf kvp.Value Is String AndAlso kvp.Value = "SwitchParameter(False)" Then
                        shell.AddParameter(kvp.Key, SwitchParameterFALSE)
                    ElseIf TypeOf kvp.Value Is String AndAlso kvp.Value = "SwitchParameter(True)" Then
                        shell.AddParameter(kvp.Key, SwitchParameterTRUE)
                    Else
                        shell.AddParameter(kvp.Key, kvp.Value)
                    End If

                Else
                    Continue For
                End If

            Next

        Catch ex As Exception
            Errors = ex.ToString()
            Return False
        End Try

        Try
            shell.Invoke()
            Return True

        Catch rex As Management.Automation.RemoteException
            Errors = rex.Message.ToString()
            Return False
        Catch ex As Exception
            Errors = ex.Message.ToString()
            Return False
        Finally
            shell.Dispose()
        End Try
    End Function


    ''' <summary>
    ''' Used only for testing purposes. Not called by MMM.
    ''' Creates a new throtteling Policy.
    ''' Because Of a bug this is never Disabled on Set-Mailbox (Even though its supposed to)
    ''' we never assign ita throttling policy and must set Identity to the Global Throttling values
    ''' using set-thttpolocy.
    ''' </summary>
    ''' <param name="DisplayName"></param>
    ''' <param name="Errors"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetupOnly_CreateThrottlingPolicy(ByVal DisplayName As String, ByRef Errors As String) As Object
        ' Creates a throttling policy named DisplayName and returns the New-ThrottlingPolicy
        ' output collection. If the policy already exists, it returns the existing policy from
        ' GetThrottlingPolicy instead, so repeated calls end up with the same policy; otherwise it
        ' returns Nothing with error text.
        Dim Result As Object = Nothing
        Errors = String.Empty

        ' Reuses the DN message even though the input here is a policy name.
        If DisplayName = String.Empty Then
            Errors = _NoDnProvidedError
            Return Nothing
        End If


        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return Nothing
            End If
        End If

        Dim shell As PowerShell = Nothing
        Try
            shell = PowerShell.Create
            shell.Runspace = _RunSpace
            shell.Commands.AddCommand("New-ThrottlingPolicy")
            shell.AddParameter("Name", DisplayName)
        Catch ex As Exception
            Errors = ex.ToString()
            Return Nothing
        End Try


        Dim CommandOutput As Collection(Of PSObject) = Nothing

        Try
            CommandOutput = shell.Invoke

            ' Output whose first item is not a throttling policy falls through to Dosomething and
            ' returns Nothing with Errors left empty.
            If CommandOutput.Count <> 0 AndAlso Not CommandOutput Is Nothing Then
                If CommandOutput.Item(0).TypeNames.Contains("Deserialized.Microsoft.Exchange.Data.Directory.SystemConfiguration.ThrottlingPolicy") Then
                    Result = CommandOutput
                    GoTo exit_
                End If

            ElseIf shell.Streams.Error(0).Exception.Message.Contains("already exists.") Then
                ' Reached when there was no output and the first error mentions an existing
                ' object; the policy is looked up by the same name and returned as a collection
                ' with Errors cleared.
                Dim strError As String = String.Empty
                Dim Identity As Object = Nothing
                Identity = GetThrottlingPolicy(DisplayName, strError)
                If Not Identity Is Nothing Then
                    Errors = String.Empty
                    Result = Identity
                    GoTo exit_
                Else
                    Errors = strError
                End If
            Else
                ' Handles empty output with no recognised error: no errors at all gives Nothing
                ' with empty Errors, while any other first error's text is returned in Errors.
                If Not shell.Streams.Error Is Nothing Then
                    If shell.Streams.Error.Count = 0 Then
                        GoTo Dosomething
                    Else
                        Errors = shell.Streams.Error(0).ToString
                        Result = Nothing
                        GoTo exit_
                    End If
                Else
                    Errors = shell.Streams.Error(0).Exception.Message
                End If

            End If
' Common landing point for the unmatched cases; Result is forced to Nothing, and control leaves
' the Try through the Finally that disposes the pipeline.
Dosomething:
            Result = Nothing
            GoTo exit_
        Catch rex As Management.Automation.RemoteException
            Errors = rex.Message.ToString()
            Return Nothing
        Catch ex As Exception
            Errors = ex.Message.ToString()
            Return Nothing
        Finally
            shell.Dispose()
        End Try
exit_:
        Return Result

    End Function


    ''' <summary>
    ''' DO NOT CALL THIS METHOD> It is part of the mailboxUpdate Controller library
    ''' This method just tests if the connect uri is working. DO NOT CALL
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetupOnly_CreateMailbox(ByVal DisplayName As String, ByVal MailboxAlias As String, ByVal password As String, ByRef Errors As String) As Object
        ' Creates a mailbox plus its user account with New-Mailbox from a display name, alias and
        ' password, returning the output collection. If a mailbox with that name already exists
        ' and is mailbox-enabled, it returns the existing Get-Mailbox collection instead;
        ' otherwise it returns Nothing.
        Dim Result As Object = Nothing
        Errors = String.Empty

        If DisplayName = String.Empty Then
            Errors = _NoDnProvidedError
            Return Nothing
        End If

        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return Nothing
            End If
        End If


        Dim shell As PowerShell = Nothing
        Try
            shell = PowerShell.Create
            shell.Runspace = _RunSpace
            shell.Commands.AddCommand("New-Mailbox")
            shell.AddParameter("Alias", MailboxAlias)
            shell.AddParameter("Name", DisplayName)
            ' GetSecureString returns Nothing for an empty password, so the Password parameter is
            ' then sent with no value.
            shell.AddParameter("Password", GetSecureString(password))
            shell.AddParameter("DisplayName", DisplayName)
            ' The new account does not have to change its password at first logon and is allowed
            ' to use remote PowerShell.
            shell.AddParameter("ResetPasswordOnNextLogon", SwitchParameterFALSE)
            shell.AddParameter("RemotePowerShellEnabled", SwitchParameterTRUE)

            ' Force suppresses the cmdlet's confirmation prompts, in the same way Confirm:false
            ' does in RemoveExchangeMailboxFromExistingADUser.
            shell.AddParameter("Force", SwitchParameterTRUE)
            ' The UPN is DisplayName plus a fixed domain suffix, so DisplayName must also be valid
            ' as the part before the @ in a UPN.
            shell.AddParameter("UserPrincipalName", DisplayName & "@MigrationServiceAccount.com")
        Catch ex As Exception
            Errors = ex.ToString()
            Return Nothing
        End Try


        Dim CommandOutput As Collection(Of PSObject) = Nothing

        Try
            CommandOutput = shell.Invoke

            If CommandOutput.Count <> 0 AndAlso Not CommandOutput Is Nothing Then
                ' Only the first output item's type is checked; on a match the whole collection is
                ' returned.
                If CommandOutput.Item(0).TypeNames.Contains(_TypeExchangeMailbox) Then
                    Result = CommandOutput
                    GoTo exit_
                End If

            ElseIf shell.Streams.Error(0).Exception.Message.Contains("already exists.") Then
                Dim strError As String = String.Empty
                Dim Identity As Object = Nothing
                ' The lookup uses DisplayName, which is also the Name given to New-Mailbox above.
                Identity = GetMailbox(DisplayName, strError)
                If Not Identity Is Nothing AndAlso Identity.count <> 0 Then
                    ' An existing object is accepted only if its IsMailboxEnabled member is True;
                    ' otherwise control goes to Dosomething and the result is Nothing with Errors
                    ' empty.
                    If Identity(0).Members("IsMailboxEnabled").Value = True Then
                        Errors = String.Empty
                        Result = Identity
                        GoTo exit_
                    Else
                        GoTo Dosomething
                    End If
                Else
                    Errors = strError
                End If
            Else
                If Not shell.Streams.Error Is Nothing Then
                    If shell.Streams.Error.Count = 0 Then
                        GoTo Dosomething
                    Else
                        Errors = shell.Streams.Error(0).ToString
                        Result = Nothing
                        GoTo exit_
                    End If
                Else
                    Errors = shell.Streams.Error(0).Exception.Message
                End If

            End If
Dosomething:
            Result = Nothing
            GoTo exit_
        Catch rex As Management.Automation.RemoteException
            Errors = rex.Message.ToString()
            Return Nothing
        Catch ex As Exception
            Errors = ex.Message.ToString()
            Return Nothing
        Finally
            shell.Dispose()
        End Try
exit_:
        Return Result

    End Function
    ''' <summary>
    ''' Mailbox enables an existing AD account.
    ''' Only called by LiveProvision Manager.
    ''' </summary>
    ''' <param name="UserDN"></param>
    ''' <param name="DataBase"></param>
    ''' <param name="MailboxAlias"></param>
    ''' <param name="Errors"></param>
    ''' <param name="LinkedMailbox"></param>
    ''' <param name="STruste"></param>
    ''' <param name="SourceEnviron"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MailboxEnableExistingADUser(ByVal UserDN As String, ByVal DataBase As String, ByVal MailboxAlias As String, ByRef Errors As String, Optional ByVal LinkedMailbox As Boolean = False, Optional ByVal STruste As String = "", Optional ByVal SourceEnviron As NetCredential = Nothing) As Object
        ' Mailbox-enables an existing AD user on the given database with Enable-Mailbox, and
        ' optionally links it to a master account in another forest. If the user already has a
        ' mailbox on a database whose name starts with DataBase, that mailbox is returned as
        ' success.
        Dim Result As Object = Nothing
        Errors = String.Empty

        If UserDN = String.Empty Then
            Errors = _NoDnProvidedError
            Return Nothing
        End If

        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return Nothing
            End If
        End If

        ' Replace removes every "CN=" in the string, not only the leading one; a value such as
        ' "CN=DB01" becomes "DB01", which is the form later compared against the mailbox's
        ' Database.
        If DataBase.StartsWith("CN=") Then
            DataBase = DataBase.Replace("CN=", String.Empty)
        End If

        Dim shell As PowerShell = Nothing

        Try
            shell = PowerShell.Create
            shell.Runspace = _RunSpace
            shell.Commands.AddCommand("Enable-Mailbox")
            shell.AddParameter("Identity", UserDN)
            shell.AddParameter("Database", DataBase)

            ' The alias is sent only when one is given; otherwise the parameter is left out and
            ' the cmdlet's own default applies.
            If Not MailboxAlias = "" Then
                shell.AddParameter("Alias", MailboxAlias)
            End If
            ' All three conditions must hold; LinkedMailbox=True without a trustee or a source
            ' credential quietly produces an ordinary, unlinked mailbox.
            If LinkedMailbox = True AndAlso Not STruste = String.Empty AndAlso Not SourceEnviron Is Nothing Then
                ' The source-forest credential and its ServerName let the remote cmdlet resolve
                ' STruste in the other forest as the linked master account.
                Dim cred As PSCredential = GetPSCredential(SourceEnviron)
                shell.AddParameter("LinkedMasterAccount", STruste)
                shell.AddParameter("LinkedDomainController", SourceEnviron.ServerName)
                shell.AddParameter("LinkedCredential", cred)
            End If

        Catch ex As Exception
            Errors = ex.ToString()
            Return Nothing
        End Try


        Dim CommandOutput As Collection(Of PSObject) = Nothing

        Try
            CommandOutput = shell.Invoke()

            ' A fresh enable returns the whole output collection, while the already-enabled path
            ' below returns a single PSObject, so callers must handle both shapes.
            If CommandOutput.Count <> 0 AndAlso Not CommandOutput Is Nothing Then
                If CommandOutput.Item(0).TypeNames.Contains(_TypeExchangeMailbox) Then
                    Result = CommandOutput
                    GoTo exit_
                End If

            ElseIf shell.Streams.Error(0).Exception.Message.Contains(_CreateMailboxAlreadyHasMailboxError) Then
                ' Reached when there was no output and the first error says the user is already a
                ' UserMailbox; the existing mailbox is read back to decide whether the call
                ' already succeeded.
                Dim strError As String = String.Empty
                Dim Identity As PSObject = Nothing
                ' TryCast yields Nothing if GetMailbox returned Nothing or any other type, so the
                ' code below only indexes a real collection.
                Dim Mailboxes As Collection(Of PSObject) = TryCast(GetMailbox(UserDN, strError), Collection(Of PSObject))
                If Not Mailboxes Is Nothing AndAlso Mailboxes.Count <> 0 Then
                    Identity = Mailboxes(0)
                End If
                If Not Identity Is Nothing Then
                    If Identity.Members("IsMailboxEnabled").Value = True Then

                        ' Prefix match that ignores case: a mailbox on database "DB01" is accepted
                        ' for DataBase "db01", and also for the shorter "DB0".
                        If Identity.Members("Database").Value.ToString.StartsWith(DataBase, StringComparison.CurrentCultureIgnoreCase) Then
                            Errors = String.Empty
                            Result = Identity
                            GoTo exit_
                        Else
                            ' The mailbox exists but on another database: the result is Nothing
                            ' with Errors empty, so a caller cannot tell this case apart from
                            ' other empty results by Errors alone.
                            Result = Nothing
                            GoTo exit_
                        End If

                    Else
                        ' A user that is not mailbox-enabled ends as Nothing with empty Errors.
                        GoTo Dosomething
                    End If
                Else
                    Errors = strError
                End If
            Else
                If Not shell.Streams.Error Is Nothing Then
                    If shell.Streams.Error.Count = 0 Then
                        GoTo Dosomething
                    Else
                        Errors = shell.Streams.Error(0).ToString
                        Result = Nothing
                        GoTo exit_
                    End If
                Else
                    Errors = shell.Streams.Error(0).Exception.Message
                End If

            End If
Dosomething:
            Result = Nothing
            GoTo exit_
        Catch rex As Management.Automation.RemoteException
            Errors = rex.Message.ToString()
            Return Nothing
        Catch ex As Exception
            Errors = ex.Message.ToString()
            Return Nothing
        Finally
            shell.Dispose()
        End Try
exit_:
        Return Result
    End Function

    ''' <summary>
    ''' Lists the Exchange servers visible to the session with Get-ExchangeServer and maps each one
    ''' onto an EX2010Server. It returns Nothing when there is no output or the first item has
    ''' another type, and also when any mapping fails.
    ''' </summary>
    Public Function GetServers(ByRef Errors As String) As List(Of EX2010Server)
        Dim sReturn As List(Of EX2010Server) = Nothing
        Errors = String.Empty

        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return Nothing
            End If
        End If

        Dim shell As PowerShell = PowerShell.Create()
        shell.Runspace = _RunSpace
        Try
            shell.Commands.AddCommand("Get-ExchangeServer")

        Catch ex As Exception

            Errors = ex.ToString()
            Return Nothing
        End Try


        Dim CommandOutput As Collection(Of PSObject) = Nothing

        Try
            CommandOutput = shell.Invoke


            ' The type is checked on the first item only; ReturnServerValuesFromPSObject checks
            ' every item again and skips the ones that do not match.
            If CommandOutput.Count <> 0 AndAlso Not CommandOutput Is Nothing Then
                If CommandOutput.Item(0).TypeNames.Contains("Deserialized.Microsoft.Exchange.Data.Directory.Management.ExchangeServer") Then
                    sReturn = ReturnServerValuesFromPSObject(CommandOutput)
                    GoTo exit_
                End If
            Else
                ' Empty output returns Nothing with Errors empty, just as a mismatched first item
                ' does.
                sReturn = Nothing
                GoTo exit_
            End If
        Catch rex As Management.Automation.RemoteException
            ' A RemoteException and any other exception both leave their Message in Errors and
            ' return Nothing.
            Errors = rex.Message.ToString()
            Return Nothing
        Catch ex As Exception
            Errors = ex.Message.ToString()
            Return Nothing
        Finally
            shell.Dispose()
        End Try
exit_:
        Return sReturn

    End Function

    ''' <summary>
    ''' Gets the throttling policy.
    ''' </summary>
    ''' <param name="Identity">The identity.</param>
    ''' <param name="Errors">The errors.</param>
    ''' <returns></returns>
    Public Function GetThrottlingPolicy(ByVal Identity As String, ByRef Errors As String) As Object
        ' Reads one throttling policy by identity and returns the Get-ThrottlingPolicy output
        ' collection, or Nothing with the first error text when nothing matched.
        Dim Result As Object = Nothing
        Errors = String.Empty

        ' Forest scoping runs before the identity check here, unlike most other methods, so an
        ' empty Identity can still trigger Set-AdServerSettings first.
        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return Nothing
            End If
        End If

        If Identity = String.Empty Then
            Errors = _NoDnProvidedError
            Return Nothing
        End If


        Dim shell As PowerShell = PowerShell.Create()
        shell.Runspace = _RunSpace
        Try
            shell.Commands.AddCommand("Get-ThrottlingPolicy")
            shell.AddParameter("Identity", Identity)

        Catch ex As Exception
            Errors = ex.ToString()
            Return Nothing
        End Try


        Dim CommandOutput As Collection(Of PSObject) = Nothing

        Try
            CommandOutput = shell.Invoke

            ' On a match the whole collection is returned; SetupOnly_CreateThrottlingPolicy hands
            ' that same collection to its own caller.
            If CommandOutput.Count <> 0 AndAlso Not CommandOutput Is Nothing Then
                If CommandOutput.Item(0).TypeNames.Contains("Deserialized.Microsoft.Exchange.Data.Directory.SystemConfiguration.ThrottlingPolicy") Then
                    Result = CommandOutput
                    GoTo exit_
                End If
            Else
                ' No output and no errors gives Nothing with Errors empty; otherwise the first
                ' error's ToString text is returned.
                If Not shell.Streams.Error Is Nothing Then
                    If shell.Streams.Error.Count = 0 Then
                        GoTo Dosomething
                    Else
                        Errors = shell.Streams.Error(0).ToString
                        Result = Nothing
                        GoTo exit_
                    End If
                Else
                    Result = Nothing
                End If
            End If
' Label just before the Catch; jumping here ends the Try normally, and Result keeps whatever value
' it already has.
Dosomething:
        Catch ex As Exception
            ' There is no separate RemoteException handler; every exception returns Nothing with
            ' only its Message in Errors.
            Errors = ex.Message.ToString()
            GoTo exit_
        Finally
            shell.Dispose()
        End Try
exit_:
        Return Result

    End Function
    ''' <summary>
    ''' Returns the mailbox. How simple.
    ''' </summary>
    ''' <param name="Identity">The identity.</param>
    ''' <param name="Errors">The errors.</param>
    ''' <returns></returns>
    Public Function GetMailbox(ByVal Identity As String, ByRef Errors As String) As Object
        ' Runs Get-Mailbox for one identity and returns the raw output collection.
        ' SetupOnly_CreateMailbox and MailboxEnableExistingADUser index its first item to read
        ' IsMailboxEnabled and Database.
        Dim Result As Object = Nothing
        Errors = String.Empty

        If Identity = String.Empty Then
            Errors = _NoDnProvidedError
            Return Nothing
        End If

        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return Nothing
            End If
        End If

        Dim shell As PowerShell = PowerShell.Create()
        shell.Runspace = _RunSpace
        Try
            shell.Commands.AddCommand("Get-Mailbox")
            shell.AddParameter("Identity", Identity)
        Catch ex As Exception
            Errors = ex.ToString()
            Return Nothing
        End Try


        Dim CommandOutput As Collection(Of PSObject) = Nothing

        Try
            CommandOutput = shell.Invoke

            If CommandOutput.Count <> 0 AndAlso Not CommandOutput Is Nothing Then
                ' Only the first item's type is checked, and the whole collection is returned, so
                ' an identity that matches several mailboxes yields all of them.
                If CommandOutput.Item(0).TypeNames.Contains(_TypeExchangeMailbox) Then
                    Result = CommandOutput
                    GoTo exit_
                End If
            Else
                ' No output and no errors means no mailbox was found, returned as Nothing with
                ' Errors empty.
                If Not shell.Streams.Error Is Nothing Then
                    If shell.Streams.Error.Count = 0 Then
                        GoTo Dosomething
                    Else
                        Errors = shell.Streams.Error(0).ToString
                        Result = Nothing
                        GoTo exit_
                    End If
                Else
                    Result = Nothing
                End If
            End If
Dosomething:
        Catch ex As Exception
            Errors = ex.Message.ToString()
            GoTo exit_
        Finally
            shell.Dispose()
        End Try
exit_:
        Return Result

    End Function

    ''' <summary>
    ''' Enables a mail contact.
    ''' </summary>
    ''' <param name="Identity">The identity.</param>
    ''' <param name="ExternalMailAddress">The external mail address.</param>
    ''' <param name="MailNickName">Name of the mail nick.</param>
    ''' <param name="Errors">The errors.</param>
    ''' <returns></returns>
    Public Function EnableMailContact(ByVal Identity As String, ByVal ExternalMailAddress As String, ByVal MailNickName As String, ByRef Errors As String) As Object
        ' Mail-enables an existing AD contact with Enable-MailContact, setting its external
        ' address and alias, and returns the output collection when the first item is a
        ' MailContact.
        Dim Result As Object = Nothing
        Errors = String.Empty

        If Identity = String.Empty Then
            Errors = _NoDnProvidedError
            Return Nothing
        End If


        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return Nothing
            End If
        End If

        Dim shell As PowerShell = PowerShell.Create()
        shell.Runspace = _RunSpace
        Try
            shell.Commands.AddCommand("Enable-MailContact")
            shell.AddParameter("Identity", Identity)
            shell.AddParameter("ExternalEmailAddress", ExternalMailAddress)
            shell.AddParameter("Alias", MailNickName)
        Catch ex As Exception
            Errors = ex.ToString()
            Return Nothing
        End Try


        Dim CommandOutput As Collection(Of PSObject) = Nothing

        Try
            CommandOutput = shell.Invoke

            ' Any other first item, or no output with no errors, leaves Result as Nothing and
            ' Errors empty.
            If CommandOutput.Count <> 0 AndAlso Not CommandOutput Is Nothing Then
                If CommandOutput.Item(0).TypeNames.Contains("Deserialized.Microsoft.Exchange.Data.Directory.Management.MailContact") Then
                    Result = CommandOutput
                    GoTo exit_
                End If
            Else
                If Not shell.Streams.Error Is Nothing Then
                    If shell.Streams.Error.Count = 0 Then
                        GoTo Dosomething
                    Else
                        Errors = shell.Streams.Error(0).ToString
                        Result = Nothing
                        GoTo exit_
                    End If
                Else
                    Result = Nothing
                End If
            End If
Dosomething:
        Catch ex As Exception
            Errors = ex.Message.ToString()
            GoTo exit_
        Finally
            shell.Dispose()
        End Try
exit_:
        Return Result
    End Function

    ''' <summary>
    ''' Creates a new mail contact AD object.
    ''' </summary>
    ''' <param name="Name">Name of the new contact.</param>
    ''' <param name="ExternalMailAddress">SMTP address of target object</param>
    ''' <param name="MailNickName">Alias of target object</param>
    ''' <param name="Errors">Any errors returned here</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NewMailContact(ByVal Name As String, ByVal ExternalMailAddress As String, ByVal MailNickName As String, ByRef Errors As String) As Object
        ' Creates a new mail contact object with New-MailContact from a name, external address and
        ' alias, and returns the output collection when the first item is a MailContact.
        Dim Result As Object = Nothing
        Errors = String.Empty

        If Name = String.Empty Then
            Errors = _NoDnProvidedError
            Return Nothing
        End If


        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return Nothing
            End If
        End If

        Dim shell As PowerShell = PowerShell.Create()
        shell.Runspace = _RunSpace
        Try
            shell.Commands.AddCommand("New-MailContact")
            shell.AddParameter("Name", Name)
            shell.AddParameter("ExternalEmailAddress", ExternalMailAddress)
            shell.AddParameter("Alias", MailNickName)
        Catch ex As Exception
            Errors = ex.ToString()
            Return Nothing
        End Try


        Dim CommandOutput As Collection(Of PSObject) = Nothing

        Try
            CommandOutput = shell.Invoke

            ' Error handling matches EnableMailContact: on no output, the first error's ToString
            ' text is returned, otherwise Errors stays empty.
            If CommandOutput.Count <> 0 AndAlso Not CommandOutput Is Nothing Then
                If CommandOutput.Item(0).TypeNames.Contains("Deserialized.Microsoft.Exchange.Data.Directory.Management.MailContact") Then
                    Result = CommandOutput
                    GoTo exit_
                End If
            Else
                If Not shell.Streams.Error Is Nothing Then
                    If shell.Streams.Error.Count = 0 Then
                        GoTo Dosomething
                    Else
                        Errors = shell.Streams.Error(0).ToString
                        Result = Nothing
                        GoTo exit_
                    End If
                Else
                    Result = Nothing
                End If
            End If
Dosomething:
        Catch ex As Exception
            Errors = ex.Message.ToString()
            GoTo exit_
        Finally
            shell.Dispose()
        End Try
exit_:
        Return Result
    End Function

    ''' <summary>
    ''' Used to mail\email enable a mail user AD object.
    ''' </summary>
    ''' <param name="Identity">Distinguished name of target object.</param>
    ''' <param name="ExternalMailAddress">SMTP address of target object</param>
    ''' <param name="MailNickName">Alias of target object</param>
    ''' <param name="DCFQDN">FQDN of target domain controller</param>
    ''' <param name="Errors">Any errors returned here</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function EnableMailUser(ByVal Identity As String, ByVal ExternalMailAddress As String, ByVal MailNickName As String, ByRef Errors As String, Optional ByVal DCFQDN As String = "") As Object
        ' Mail-enables an existing AD user as a mail user with Enable-MailUser and returns the
        ' output collection when the first item is a MailUser.
        Dim Result As Object = Nothing
        Errors = String.Empty

        If Identity = String.Empty Then
            Errors = _NoDnProvidedError
            Return Nothing
        End If



        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return Nothing
            End If
        End If

        Dim shell As PowerShell = PowerShell.Create()
        shell.Runspace = _RunSpace
        Try
            shell.Commands.AddCommand("Enable-MailUser")
            shell.AddParameter("Identity", Identity)
            shell.AddParameter("ExternalEmailAddress", ExternalMailAddress)
            shell.AddParameter("Alias", MailNickName)
            ' A domain controller is sent only when one is given, so the cmdlet can be tied to the
            ' DC that just wrote the object; otherwise the session's own choice applies.
            If Not String.IsNullOrEmpty(DCFQDN) Then
                shell.AddParameter("DomainController", DCFQDN)
            End If

        Catch ex As Exception
            Errors = ex.ToString()
            Return Nothing
        End Try


        Dim CommandOutput As Collection(Of PSObject) = Nothing

        Try
            CommandOutput = shell.Invoke

            If CommandOutput.Count <> 0 AndAlso Not CommandOutput Is Nothing Then
                If CommandOutput.Item(0).TypeNames.Contains("Deserialized.Microsoft.Exchange.Data.Directory.Management.MailUser") Then
                    Result = CommandOutput
                    GoTo exit_
                End If
            Else
                If Not shell.Streams.Error Is Nothing Then
                    If shell.Streams.Error.Count = 0 Then
                        GoTo Dosomething
                    Else
                        Errors = shell.Streams.Error(0).ToString
                        Result = Nothing
                        GoTo exit_
                    End If
                Else
                    Result = Nothing
                End If
            End If
Dosomething:
        Catch ex As Exception
            Errors = ex.Message.ToString()
            GoTo exit_
        Finally
            shell.Dispose()
        End Try
exit_:
        Return Result
    End Function

    ''' <summary>
    ''' Mail-enables distribution group objects.
    ''' </summary>
    ''' <param name="Identity">The identity.</param>
    ''' <param name="MailNickName">Name of the mail nick.</param>
    ''' <param name="Errors">The errors.</param>
    ''' <returns></returns>
    Public Function EnableGroup(ByVal Identity As String, ByVal MailNickName As String, ByRef Errors As String) As Object
        ' Mail-enables an existing group with Enable-DistributionGroup under the given alias and
        ' returns the output collection when the first item is a DistributionGroup.
        Dim Result As Object = Nothing
        Errors = String.Empty

        If Identity = String.Empty Then
            Errors = _NoDnProvidedError
            Return Nothing
        End If


        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                Return Nothing
            End If
        End If

        Dim shell As PowerShell = PowerShell.Create()
        shell.Runspace = _RunSpace
        Try
            shell.Commands.AddCommand("enable-DistributionGroup")
            shell.AddParameter("Identity", Identity)
            shell.AddParameter("Alias", MailNickName)
        Catch ex As Exception
            Errors = ex.ToString()
            Return Nothing
        End Try


        Dim CommandOutput As Collection(Of PSObject) = Nothing

        Try
            CommandOutput = shell.Invoke

            ' No output with no errors, or a first item of another type, returns Nothing with
            ' Errors empty.
            If CommandOutput.Count <> 0 AndAlso Not CommandOutput Is Nothing Then
                If CommandOutput.Item(0).TypeNames.Contains("Deserialized.Microsoft.Exchange.Data.Directory.Management.DistributionGroup") Then
                    Result = CommandOutput
                    GoTo exit_
                End If
            Else
                If Not shell.Streams.Error Is Nothing Then
                    If shell.Streams.Error.Count = 0 Then
                        GoTo Dosomething
                    Else
                        Errors = shell.Streams.Error(0).ToString
                        Result = Nothing
                        GoTo exit_
                    End If
                Else
                    Result = Nothing
                End If
            End If
Dosomething:
        Catch ex As Exception
            Errors = ex.Message.ToString()
            GoTo exit_
        Finally
            shell.Dispose()
        End Try
exit_:
        Return Result

    End Function

    ''' <summary>
    ''' Reads the global address lists and runs Update-GlobalAddressList on the first one returned.
    ''' It returns True only when that second command leaves the error stream empty.
    ''' </summary>
    Public Function UpdateGal(ByVal DomainToExecute As NetCredential, ByRef Errors As String) As Boolean
        Dim bReturn As Boolean = False
        Errors = String.Empty


        ' Only ServerName is checked; an empty value fails before any remote call is made.
        If DomainToExecute.ServerName = String.Empty Then
            Errors = _NoEllerixDomainInfo
            bReturn = False
            GoTo exit_
        End If

        If Common.ObtainAppSetting("UseAdServerSettingsEntireForest", Common.AppSettingType.LOGICALTYPE, "Control", False, "") = True Then
            Dim strError As String = String.Empty
            If SetRecipeintScopeViewEntireForest(strError) = False Then
                Errors = strError
                bReturn = False
                GoTo exit_
            End If
        End If

        Dim shell As PowerShell = PowerShell.Create()
        shell.Runspace = _RunSpace

        Try
            shell.Commands.AddCommand("Get-GlobalAddressList")
        Catch ex As Exception
            Errors = ex.ToString()
            bReturn = False
            shell.Dispose()
            GoTo exit_
        End Try


        Dim CommandOutput As Collection(Of PSObject) = Nothing
        Try
            ' Invoke failures are not caught here, so remote failures reach the caller as exceptions.
            CommandOutput = shell.Invoke

            If CommandOutput.Count <> 0 AndAlso Not CommandOutput Is Nothing Then
                ' Only the first address list returned is updated; any others in the output are
                ' ignored.
                Dim PSO As PSObject = CommandOutput.Item(0)
                If PSO.TypeNames.Contains(_TypeGAL) Then
                    ' The same pipeline is reused for the second command: clearing Commands
                    ' removes Get-GlobalAddressList so that Invoke runs only the update.
                    shell.Commands.Clear()
                    shell.Commands.AddCommand("Update-GlobalAddressList")
                    ' The deserialized address list object itself is passed as Identity, rather
                    ' than its name.
                    shell.AddParameter("Identity", PSO)
                    shell.Invoke()
                    ' Returning from inside the Try still runs the Finally below, so the pipeline
                    ' is disposed on every result path.
                    If shell.Streams.Error Is Nothing OrElse shell.Streams.Error.Count = 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Finally
            shell.Dispose()
        End Try
exit_:
        Return bReturn

    End Function
    ''' <summary>
    ''' Common helper method that takes an Exchange2010 mailbox PSObject and returns servers values based on the properties.
    ''' </summary>
    ''' <param name="CommandReturnObject">PSObject.</param>
    ''' <returns></returns>
    Private Function ReturnServerValuesFromPSObject(ByVal CommandReturnObject As Collection(Of PSObject)) As List(Of EX2010Server)

        ' Copies the role flags and identifying strings of each ExchangeServer object into a new
        ' EX2010Server. Any failure while reading members returns Nothing for the whole list,
        ' never a partial one.
        Dim PSO As PSObject = Nothing
        Dim NewServer As EX2010Server

        Try
            Dim ServerList As New List(Of EX2010Server)
            For Each PSO In CommandReturnObject
                '2010
                If PSO.TypeNames.Contains("Deserialized.Microsoft.Exchange.Data.Directory.Management.ExchangeServer") Then
                    NewServer = New EX2010Server
                    ' CBool turns a missing value (Nothing) into False, so an absent role flag
                    ' reads as the server not having that role.
                    NewServer.IsCASServer = CBool(PSO.Members("IsClientAccessServer").Value)
                    NewServer.IsE14iorLaterServer = CBool(PSO.Members("IsE14OrLater").Value)
                    NewServer.IsHUBTransport = CBool(PSO.Members("IsHubTransportServer").Value)
                    NewServer.IsMailboxServer = CBool(PSO.Members("IsMailboxServer").Value)
                    NewServer.IsUMServer = CBool(PSO.Members("IsUnifiedMessagingServer").Value)
                    NewServer.IsValid = CBool(PSO.Members("IsValid").Value)

                    ' CStr leaves a Nothing member value as Nothing instead of an empty string.
                    NewServer.LegDN = CStr(PSO.Members("ExchangeLegacyDN").Value)
                    NewServer.MemberofADDomain = CStr(PSO.Members("Domain").Value)
                    NewServer.MemberofADSite = CStr(PSO.Members("Site").Value)
                    NewServer.ServerEdititon = CStr(PSO.Members("Edition").Value)
                    ' ServerName is taken from the Identity member, not from Name.
                    NewServer.ServerName = CStr(PSO.Members("Identity").Value)
                    NewServer.DN = CStr(PSO.Members("DistinguishedName").Value)
                    NewServer.FQDN = CStr(PSO.Members("Fqdn").Value)
                    NewServer.AdminDisplayVersion = CStr(PSO.Members("AdminDisplayVersion").Value)
                    ServerList.Add(NewServer)
                End If
            Next
            Return ServerList
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies a plain string into a SecureString one character at a time; Nothing or an empty
    ''' string returns Nothing instead of an empty SecureString.
    ''' </summary>
    Private Function GetSecureString(ByVal Value As String) As Security.SecureString
        If String.IsNullOrEmpty(Value) Then
            Return Nothing
        Else
            Dim NewSecStr As New Security.SecureString
            For i As Integer = 0 To Value.Length - 1
                NewSecStr.AppendChar(Value.Substring(i, 1))
            Next
            Return NewSecStr
        End If
    End Function
    ''' <summary>
    ''' Builds the PSCredential used for the session and for linked mailboxes: the user name is
    ''' Domain &amp; "\" &amp; Username, and the password is copied into a SecureString character by
    ''' character.
    ''' </summary>
    Private Function GetPSCredential(ByVal AdEnviron As NetCredential) As PSCredential
        If AdEnviron Is Nothing Then
            Return Nothing
        Else
            Dim NewSecStr As New Security.SecureString
            ' Reads Password directly, so the NetCredential is expected to carry a non-Nothing
            ' password.
            For i As Integer = 0 To AdEnviron.Password.Length - 1
                NewSecStr.AppendChar(AdEnviron.Password.Substring(i, 1))
            Next
            Dim NewPSCred As New PSCredential(AdEnviron.Domain & "\" & AdEnviron.Username, NewSecStr)
            Return NewPSCred
        End If
    End Function

    ''' <summary>
    ''' Strips braces and hyphens from a GUID string, then reverses the byte order of the first
    ''' three groups and keeps the rest. Example: "{00112233-4455-6677-8899-AABBCCDDEEFF}" becomes
    ''' "00112233445566778899AABBCCDDEEFF", and the result is "33221100554477668899AABBCCDDEEFF".
    ''' </summary>
    Private Function ConvertStringGUIDToHexStringGUID(ByVal strGUID)
        Dim strRet As Object = String.Empty
        ' The loop runs one step past the last character; Mid there returns an empty string, so
        ' that extra step adds nothing.
        For i = 0 To Len(strGUID)
            Dim strChar = Mid(strGUID, i + 1, 1)
            If strChar <> "{" AndAlso strChar <> "}" AndAlso strChar <> "-" Then strRet = strRet + strChar
        Next

        ' The pairs at positions 1, 3, 5 and 7 are reversed, then the pairs at 9 and 11 swap, then
        ' the pairs at 13 and 15; everything from position 17 on is copied unchanged.
        ConvertStringGUIDToHexStringGUID = Mid(strRet, 7, 2) + Mid(strRet, 5, 2) + Mid(strRet, 3, 2) + Mid(strRet, 1, 2) + Mid(strRet, 11, 2) + Mid(strRet, 9, 2) + Mid(strRet, 15, 2) + Mid(strRet, 13, 2) + Mid(strRet, 17, Len(strRet))
    End Function


#Region " IDisposable Support "
    ''' <summary>
    ''' Set after the first Dispose so that later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only a runspace that actually opened is closed; a failure while closing is
                ' swallowed and the flag is cleared on both paths, so Dispose itself never throws
                ' from here.
                If _RunSpaceEnbaled Then
                    Try
                        _RunSpace.Close()
                        _RunSpaceEnbaled = False
                    Catch ex As Exception
                        _RunSpaceEnbaled = False
                    End Try
                End If


            End If

        End If
        ' Set even when disposing is False, so a later Dispose(True) will no longer close the
        ' runspace.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closes the shared runspace; a disposed object can no longer run commands, since the
        ' methods do not reopen it.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region


End Class
