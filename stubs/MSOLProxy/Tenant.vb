' Stand-in for the MSOnline service behind MSOLProxy.exe: the tenant (company, domains, licence
' SKUs, subscriptions, users) is kept in a plain XML file, msol.xml beside the program or the file
' that the environment variable ELLERIX_MSOL names, and the MSOnline commands read and change it.
' Scripts run as PowerShell runs them (TenantScript), in the forms the project's scripts take.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports Ellerix.Proxies.Powershell

Public Enum DomainStatus
    Unverified = 0
    Verified = 1
    PendingDeletion = 2
End Enum

<Flags()>
Public Enum DomainCapabilities
    None = 0
    Email = 1
    Sharepoint = 2
    OfficeCommunicationsOnline = 4
End Enum

Public Class ServicePlan
    Public ServiceName As String
    Public ServicePlanId As Guid
    Public ServiceType As String
    Public TargetClass As String
End Class

Public Class ServiceStatus
    Public ProvisioningStatus As String
    Public ServicePlan As ServicePlan
End Class

Public Class UserLicense
    Public AccountSkuId As String
    Public ServiceStatus As New List(Of ServiceStatus)

    ''' <summary>The account and part number of the SKU, from AccountSkuId ("account:part").</summary>
    Public ReadOnly Property AccountSku As AccountSku
        Get
            Return New AccountSku With {.AccountSkuId = AccountSkuId, .AccountName = AccountSkuId.Split(":"c)(0), .SkuPartNumber = AccountSkuId.Substring(AccountSkuId.IndexOf(":"c) + 1)}
        End Get
    End Property
End Class

''' <summary>What New-MsolLicenseOptions makes: a SKU and the service plans of it to disable.</summary>
Public Class LicenseOptions
    Public AccountSku As AccountSku
    Public DisabledServicePlans As List(Of String)
End Class

Public Class AccountSku
    Public AccountName As String
    Public AccountSkuId As String
    Public SkuId As Guid
    Public SkuPartNumber As String
    Public ActiveUnits As Integer
    Public ConsumedUnits As Integer
    Public TargetClass As String
    Public ServiceStatus As New List(Of ServiceStatus)
End Class

Public Class Domain
    Public Name As String
    Public IsDefault As Boolean
    Public IsInitial As Boolean
    Public Status As DomainStatus
    Public Capabilities As DomainCapabilities
    Public Authentication As String
End Class

Public Class CompanyInformation
    Public DisplayName As String
    Public Street As String
    Public City As String
    Public State As String
    Public PostalCode As String
    Public Country As String
    Public CountryLetterCode As String
    Public TelephoneNumber As String
    Public PreferredLanguage As String
    Public TechnicalNotificationEmails As New List(Of String)
    Public DirectorySynchronizationEnabled As Boolean
End Class

Public Class Subscription
    Public ObjectId As Guid
    Public SkuId As Guid
    Public SkuPartNumber As String
    Public Status As String
    Public TotalLicenses As Integer
    Public DateCreated As Date
    Public NextLifecycleDate As Date
End Class

Public Class User
    Public ObjectId As Guid
    Public UserPrincipalName As String
    Public DisplayName As String
    Public FirstName As String
    Public LastName As String
    Public Title As String
    Public Department As String
    Public Office As String
    Public PhoneNumber As String
    Public StreetAddress As String
    Public City As String
    Public State As String
    Public PostalCode As String
    Public Country As String
    Public UsageLocation As String
    Public PreferredLanguage As String
    Public UserType As String = "Member"
    Public BlockCredential As Boolean
    Public PasswordNeverExpires As Boolean
    Public StrongPasswordRequired As Boolean = True
    Public Password As String
    Public AlternateEmailAddresses As New List(Of String)
    Public ProxyAddresses As New List(Of String)
    Public Licenses As New List(Of UserLicense)
    Public WhenCreated As Date
    ''' <summary>Set when the user is in the recycle bin.</summary>
    Public SoftDeletionTimestamp As Date?

    Public ReadOnly Property IsLicensed As Boolean
        Get
            Return Licenses.Count <> 0
        End Get
    End Property
End Class

Public Class Tenant
    Public Company As New CompanyInformation
    Public Domains As New List(Of Domain)
    Public AccountSkus As New List(Of AccountSku)
    Public Subscriptions As New List(Of Subscription)
    Public Users As New List(Of User)

    Private Shared ReadOnly _serializer As New XmlSerializer(GetType(Tenant))

    Private Shared ReadOnly Property FilePath As String
        Get
            If Not String.IsNullOrEmpty(Environment.GetEnvironmentVariable("ELLERIX_MSOL")) Then Return Environment.GetEnvironmentVariable("ELLERIX_MSOL")
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "msol.xml")
        End Get
    End Property

    ''' <summary>
    ''' Runs a script of MSOnline commands on the tenant file and returns what it writes out; the
    ''' session's variables are the script's.
    ''' </summary>
    Public Shared Function Run(ByVal script As String, ByVal variables As Dictionary(Of String, Object)) As List(Of Object)
        Dim t As Tenant
        Using fs As New FileStream(FilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
            t = CType(_serializer.Deserialize(fs), Tenant)
        End Using

        Dim runner As New TenantScript(t, script, variables)
        Dim result As List(Of Object) = runner.Run()

        If runner.Changed Then
            Using fs As New FileStream(FilePath, FileMode.Create, FileAccess.Write, FileShare.None)
                _serializer.Serialize(fs, t)
            End Using
        End If

        Return result
    End Function

    ''' <summary>
    ''' Runs one MSOnline command with its arguments (a switch has the value True) and returns what
    ''' it writes out; changed is set when it changes the tenant.
    ''' </summary>
    Friend Shared Function Command(ByVal t As Tenant, ByVal name As String, ByVal args As Dictionary(Of String, Object), ByRef changed As Boolean) As List(Of Object)
        Dim result As New List(Of Object)
        Dim live As List(Of User) = t.Users.Where(Function(u) Not u.SoftDeletionTimestamp.HasValue).ToList()

        Select Case name.ToLowerInvariant()
            Case "get-msoluser"
                If args.ContainsKey("UserPrincipalName") OrElse args.ContainsKey("ObjectId") Then
                    result.Add(FindUser(name, live, args))
                ElseIf args.ContainsKey("SearchString") Then
                    Dim s As String = CStr(args("SearchString"))
                    result.AddRange(live.Where(Function(u) u.UserPrincipalName.StartsWith(s, StringComparison.OrdinalIgnoreCase) OrElse (u.DisplayName IsNot Nothing AndAlso u.DisplayName.StartsWith(s, StringComparison.OrdinalIgnoreCase))))
                Else
                    result.AddRange(live)
                End If
            Case "new-msoluser"
                Dim upn As String = CStr(Required(name, args, "UserPrincipalName"))
                Required(name, args, "DisplayName")
                If Not t.Domains.Any(Function(d) d.Status = DomainStatus.Verified AndAlso upn.EndsWith("@" & d.Name, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New PowerShellException("The domain portion of the userPrincipalName property is invalid. You must use one of the verified domains in your organization.", name, "InvalidOperation", "MicrosoftOnlineException", upn, "User")
                End If
                If t.Users.Any(Function(u) u.UserPrincipalName.Equals(upn, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New PowerShellException("A user with the user principal name '" & upn & "' already exists.", name, "InvalidOperation", "MicrosoftOnlineException", upn, "User")
                End If
                Dim user As New User With {.ObjectId = Guid.NewGuid(), .WhenCreated = Date.UtcNow}
                SetFields(name, user, args, "ForceChangePassword")
                t.Users.Add(user)
                result.Add(user)
                changed = True
            Case "set-msoluser"
                SetFields(name, FindUser(name, live, args), args, "UserPrincipalName", "ObjectId")
                changed = True
            Case "set-msoluserpassword"
                FindUser(name, live, args).Password = CStr(Required(name, args, "NewPassword"))
                changed = True
            Case "remove-msoluser"
                If args.ContainsKey("RemoveFromRecycleBin") Then
                    t.Users.Remove(FindUser(name, t.Users.Except(live).ToList(), args))
                Else
                    FindUser(name, live, args).SoftDeletionTimestamp = Date.UtcNow
                End If
                changed = True
            Case "get-msolaccountsku"
                For Each sku As AccountSku In t.AccountSkus
                    sku.ConsumedUnits = live.Where(Function(u) u.Licenses.Any(Function(l) l.AccountSkuId.Equals(sku.AccountSkuId, StringComparison.OrdinalIgnoreCase))).Count()
                    result.Add(sku)
                Next
            Case "get-msoldomain"
                result.AddRange(t.Domains)
            Case "get-msolcompanyinformation"
                result.Add(t.Company)
            Case "get-msolsubscription"
                result.AddRange(t.Subscriptions)
            Case "new-msollicenseoptions"
                Dim sku As AccountSku = FindSku(t, name, CStr(Required(name, args, "AccountSkuId")))
                Dim disabled As List(Of String) = TenantScript.Elements(If(args.ContainsKey("DisabledPlans"), args("DisabledPlans"), Nothing)).Select(Function(p) CStr(p)).ToList()
                For Each plan As String In disabled
                    If Not sku.ServiceStatus.Any(Function(s) s.ServicePlan.ServiceName.Equals(plan, StringComparison.OrdinalIgnoreCase)) Then
                        Throw New PowerShellException("Unable to find the service plan " & plan & " in the SKU " & sku.AccountSkuId & ".", name, "InvalidArgument", "MicrosoftOnlineException", plan, "String")
                    End If
                Next
                result.Add(New LicenseOptions With {.AccountSku = sku, .DisabledServicePlans = disabled})
            Case "set-msoluserlicense"
                Dim user As User = FindUser(name, live, args)
                If args.ContainsKey("AddLicenses") Then
                    For Each sku As Object In TenantScript.Elements(args("AddLicenses"))
                        AddLicense(t, name, live, user, CStr(sku))
                    Next
                End If
                If args.ContainsKey("LicenseOptions") Then
                    ' The options' licence (given first where the user lacks it) has the plans they
                    ' name disabled and its other plans provisioned.
                    Dim options As LicenseOptions = CType(args("LicenseOptions"), LicenseOptions)
                    If Not user.Licenses.Any(Function(l) l.AccountSkuId.Equals(options.AccountSku.AccountSkuId, StringComparison.OrdinalIgnoreCase)) Then AddLicense(t, name, live, user, options.AccountSku.AccountSkuId)
                    For Each status As ServiceStatus In user.Licenses.First(Function(l) l.AccountSkuId.Equals(options.AccountSku.AccountSkuId, StringComparison.OrdinalIgnoreCase)).ServiceStatus
                        status.ProvisioningStatus = If(options.DisabledServicePlans.Contains(status.ServicePlan.ServiceName, StringComparer.OrdinalIgnoreCase), "Disabled", "Success")
                    Next
                End If
                changed = True
            Case Else
                Throw New PowerShellException("The term '" & name & "' is not recognized as the name of a cmdlet, function, script file, or operable program.", name, "ObjectNotFound", "CommandNotFoundException", name, "String")
        End Select

        Return result
    End Function

    Private Shared Function FindSku(ByVal t As Tenant, ByVal command As String, ByVal accountSkuId As String) As AccountSku
        Dim sku As AccountSku = t.AccountSkus.FirstOrDefault(Function(s) s.AccountSkuId.Equals(accountSkuId, StringComparison.OrdinalIgnoreCase))
        If sku Is Nothing Then Throw New PowerShellException("Unable to assign this license because it is invalid. Use the Get-MsolAccountSku cmdlet to retrieve a list of valid licenses.", command, "OperationStopped", "MicrosoftOnlineException", accountSkuId, "String")
        Return sku
    End Function

    ''' <summary>
    ''' Gives the user a licence of the SKU with all its service plans provisioned, while the SKU
    ''' has units left.
    ''' </summary>
    Private Shared Sub AddLicense(ByVal t As Tenant, ByVal command As String, ByVal live As List(Of User), ByVal user As User, ByVal accountSkuId As String)
        Dim sku As AccountSku = FindSku(t, command, accountSkuId)
        If user.Licenses.Any(Function(l) l.AccountSkuId.Equals(sku.AccountSkuId, StringComparison.OrdinalIgnoreCase)) Then
            Throw New PowerShellException("Unable to assign this license because the license is already assigned to the user.", command, "OperationStopped", "MicrosoftOnlineException", user.UserPrincipalName, "User")
        End If
        If live.Where(Function(u) u.Licenses.Any(Function(l) l.AccountSkuId.Equals(sku.AccountSkuId, StringComparison.OrdinalIgnoreCase))).Count() >= sku.ActiveUnits Then
            Throw New PowerShellException("Unable to assign this license because the number of allowed licenses has been exceeded.", command, "OperationStopped", "MicrosoftOnlineException", sku.AccountSkuId, "String")
        End If
        user.Licenses.Add(New UserLicense With {.AccountSkuId = sku.AccountSkuId, .ServiceStatus = sku.ServiceStatus.Select(Function(s) New ServiceStatus With {.ServicePlan = s.ServicePlan, .ProvisioningStatus = "Success"}).ToList()})
    End Sub

    Private Shared Function Required(ByVal command As String, ByVal args As Dictionary(Of String, Object), ByVal parameter As String) As Object
        If Not args.ContainsKey(parameter) OrElse args(parameter) Is Nothing Then
            Throw New PowerShellException("Cannot process command because of one or more missing mandatory parameters: " & parameter & ".", command, "InvalidArgument", "ParameterBindingException", parameter, "String")
        End If
        Return args(parameter)
    End Function

    Private Shared Function FindUser(ByVal command As String, ByVal users As List(Of User), ByVal args As Dictionary(Of String, Object)) As User
        Dim found As User
        Dim key As String
        If args.ContainsKey("ObjectId") Then
            key = CStr(args("ObjectId"))
            found = users.FirstOrDefault(Function(u) u.ObjectId.ToString().Equals(key, StringComparison.OrdinalIgnoreCase))
        Else
            key = CStr(Required(command, args, "UserPrincipalName"))
            found = users.FirstOrDefault(Function(u) u.UserPrincipalName.Equals(key, StringComparison.OrdinalIgnoreCase))
        End If
        If found Is Nothing Then Throw New PowerShellException("User Not Found.  User: " & key & ".", command, "OperationStopped", "MicrosoftOnlineException", key, "User")
        Return found
    End Function

    ''' <summary>
    ''' Gives each argument to the user field of its name, converted to the field's type. Names in
    ''' skip are taken by the command itself.
    ''' </summary>
    Private Shared Sub SetFields(ByVal command As String, ByVal user As User, ByVal args As Dictionary(Of String, Object), ByVal ParamArray skip As String())
        For Each arg As KeyValuePair(Of String, Object) In args
            If skip.Contains(arg.Key, StringComparer.OrdinalIgnoreCase) Then Continue For
            Dim f As FieldInfo = GetType(User).GetField(arg.Key, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If f Is Nothing OrElse f.Name = "ObjectId" OrElse f.Name = "Licenses" Then
                Throw New PowerShellException("A parameter cannot be found that matches parameter name '" & arg.Key & "'.", command, "InvalidArgument", "ParameterBindingException", arg.Key, "String")
            End If
            If f.FieldType Is GetType(List(Of String)) Then
                Dim values As New List(Of String)
                If TypeOf arg.Value Is IEnumerable AndAlso Not TypeOf arg.Value Is String Then
                    For Each v As Object In CType(arg.Value, IEnumerable)
                        values.Add(CStr(v))
                    Next
                ElseIf arg.Value IsNot Nothing Then
                    values.Add(CStr(arg.Value))
                End If
                f.SetValue(user, values)
            Else
                f.SetValue(user, Convert.ChangeType(arg.Value, f.FieldType))
            End If
        Next
    End Sub

End Class

''' <summary>
''' Runs a script of MSOnline commands as PowerShell does, in the forms the project's scripts take:
''' statements on lines or separated by ";"; "$v = ..." and "$v += ..."; if/elseif/else; foreach
''' ($x in ...) with continue; throw; commands with -Name value, -Name:value and -Switch arguments,
''' piped into further commands, select-object -ExpandProperty and ?{...}; expressions of quoted
''' text, numbers, $variables with .Member and [index], (...) and $(...), joined by +, !, -eq,
''' -like, -notlike and -and.
''' </summary>
Friend NotInheritable Class TenantScript
    Private NotInheritable Class Token
        ''' <summary>"s" quoted text, "v" variable, "w" word, "p" punctuation (";" ends a statement).</summary>
        Public Kind As Char
        Public Text As String
    End Class

    ''' <summary>Thrown by continue, caught by the loop it is in.</summary>
    Private NotInheritable Class ContinueLoop
        Inherits Exception
    End Class

    Private Const Quotes As String = "'‘’"
    Private ReadOnly _tenant As Tenant
    Private ReadOnly _script As String
    Private ReadOnly _variables As Dictionary(Of String, Object)
    Private ReadOnly _tokens As New List(Of Token)
    Private _i As Integer
    Public Changed As Boolean

    Public Sub New(ByVal tenant As Tenant, ByVal script As String, ByVal variables As Dictionary(Of String, Object))
        _tenant = tenant
        _script = script
        _variables = variables
        Dim i As Integer = 0
        Do While i < script.Length
            Dim c As Char = script(i)
            Dim start As Integer = i
            If c = vbLf OrElse c = vbCr OrElse c = ";"c Then
                Add("p"c, ";")
                i += 1
            ElseIf Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf Quotes.IndexOf(c) >= 0 OrElse c = """"c Then
                Dim closing As String = If(c = """"c, """", Quotes)
                Dim value As New StringBuilder
                i += 1
                Do
                    If i >= script.Length Then Throw Failure("The string is missing the terminator: " & c & ".")
                    If closing.IndexOf(script(i)) >= 0 Then
                        ' A doubled quote stands for itself.
                        If i + 1 >= script.Length OrElse closing.IndexOf(script(i + 1)) < 0 Then Exit Do
                        i += 1
                    End If
                    value.Append(script(i))
                    i += 1
                Loop
                i += 1
                Add("s"c, value.ToString())
            ElseIf c = "$"c AndAlso i + 1 < script.Length AndAlso script(i + 1) = "("c Then
                Add("p"c, "$(")
                i += 2
            ElseIf c = "$"c Then
                i += 1
                Do While i < script.Length AndAlso (Char.IsLetterOrDigit(script(i)) OrElse script(i) = "_"c)
                    i += 1
                Loop
                Add("v"c, script.Substring(start + 1, i - start - 1))
            ElseIf c = "+"c AndAlso i + 1 < script.Length AndAlso script(i + 1) = "="c Then
                Add("p"c, "+=")
                i += 2
            ElseIf "(){}[]|.,+=!?".IndexOf(c) >= 0 Then
                Add("p"c, c)
                i += 1
            Else
                ' A bare value such as jane.doe@target.example is one word; a member name after "." ends at the next ".".
                Dim member As Boolean = _tokens.Count > 0 AndAlso _tokens(_tokens.Count - 1).Kind = "p"c AndAlso _tokens(_tokens.Count - 1).Text = "."
                Do While i < script.Length AndAlso (Char.IsLetterOrDigit(script(i)) OrElse "_-*".IndexOf(script(i)) >= 0 OrElse (c <> "-"c AndAlso Not member AndAlso ".@:".IndexOf(script(i)) >= 0))
                    i += 1
                Loop
                If i = start Then Throw Failure("Unexpected token '" & c & "' in expression or statement.")
                ' "-Name:" takes the value after it.
                If c = "-"c AndAlso i < script.Length AndAlso script(i) = ":"c Then i += 1
                Add("w"c, script.Substring(start, i - start))
            End If
        Loop
    End Sub

    Private Sub Add(ByVal kind As Char, ByVal text As String)
        _tokens.Add(New Token With {.Kind = kind, .Text = text})
    End Sub

    Public Function Run() As List(Of Object)
        Dim output As New List(Of Object)
        Statements(output)
        If _i < _tokens.Count Then Throw Failure("Unexpected token '" & _tokens(_i).Text & "' in expression or statement.")
        Return output
    End Function

    Private Function Failure(ByVal message As String) As PowerShellException
        Return New PowerShellException(message, "", "ParserError", "ParseException", _script, "String")
    End Function

    Private Function Peek() As Token
        Return If(_i < _tokens.Count, _tokens(_i), Nothing)
    End Function

    ''' <summary>Whether the next token is this word or punctuation.</summary>
    Private Function At(ByVal text As String) As Boolean
        Return _i < _tokens.Count AndAlso _tokens(_i).Kind <> "s"c AndAlso _tokens(_i).Kind <> "v"c AndAlso _tokens(_i).Text.Equals(text, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Sub Expect(ByVal text As String)
        If Not At(text) Then Throw Failure("Missing '" & text & "' in the script.")
        _i += 1
    End Sub

    Private Function AtEndOfCommand() As Boolean
        Return _i >= _tokens.Count OrElse At("|") OrElse At(")") OrElse At("}") OrElse At(";")
    End Function

    ''' <summary>Runs statements up to the end of the script or of the block.</summary>
    Private Sub Statements(ByVal output As List(Of Object))
        Do
            Do While At(";")
                _i += 1
            Loop
            If _i >= _tokens.Count OrElse At("}") Then Return
            Statement(output)
        Loop
    End Sub

    Private Sub Statement(ByVal output As List(Of Object))
        If At("if") Then
            Dim done As Boolean = False
            Do
                _i += 1
                Expect("(")
                Dim test As Boolean = Truthy(Value(Pipeline()))
                Expect(")")
                done = Body(test AndAlso Not done, output) OrElse done
                Do While At(";")
                    _i += 1
                Loop
            Loop While At("elseif")
            If At("else") Then
                _i += 1
                Body(Not done, output)
            End If
        ElseIf At("foreach") Then
            _i += 1
            Expect("(")
            Dim name As String = _tokens(_i).Text
            _i += 1
            Expect("in")
            Dim items As List(Of Object) = Pipeline()
            Expect(")")
            Dim start As Integer = _i
            For Each item As Object In items
                _i = start
                _variables(name) = item
                Try
                    Body(True, output)
                Catch ex As ContinueLoop
                End Try
            Next
            _i = start
            Body(False, output)
        ElseIf At("continue") Then
            Throw New ContinueLoop()
        ElseIf At("throw") Then
            _i += 1
            Dim message As String = Convert.ToString(Value(Pipeline()))
            Throw New PowerShellException(message, "", "OperationStopped", "RuntimeException", message, "String")
        ElseIf Peek().Kind = "v"c AndAlso _i + 1 < _tokens.Count AndAlso _tokens(_i + 1).Kind = "p"c AndAlso (_tokens(_i + 1).Text = "=" OrElse _tokens(_i + 1).Text = "+=") Then
            Dim name As String = _tokens(_i).Text
            Dim increase As Boolean = _tokens(_i + 1).Text = "+="
            _i += 2
            Dim v As Object = Value(Pipeline())
            _variables(name) = If(increase, Plus(Variable(name), v), v)
        Else
            output.AddRange(Pipeline())
        End If
    End Sub

    ''' <summary>Runs the {block} that follows, or only steps over it; returns run.</summary>
    Private Function Body(ByVal run As Boolean, ByVal output As List(Of Object)) As Boolean
        Expect("{")
        If run Then
            Statements(output)
        Else
            Dim depth As Integer = 0
            Do Until depth = 0 AndAlso At("}")
                If _i >= _tokens.Count Then Throw Failure("Missing closing '}' in statement block.")
                If At("{") Then depth += 1
                If At("}") Then depth -= 1
                _i += 1
            Loop
        End If
        Expect("}")
        Return run
    End Function

    ''' <summary>A command or an expression, piped into the commands that follow it.</summary>
    Private Function Pipeline() As List(Of Object)
        Dim items As List(Of Object)
        Dim first As Token = Peek()
        Dim number As Integer
        If first IsNot Nothing AndAlso first.Kind = "w"c AndAlso Not first.Text.StartsWith("-") AndAlso Not Integer.TryParse(first.Text, number) Then
            items = CommandCall(New List(Of Object))
        Else
            items = Elements(Expression())
        End If
        Do While At("|")
            _i += 1
            items = CommandCall(items)
        Loop
        Return items
    End Function

    Private Function CommandCall(ByVal input As List(Of Object)) As List(Of Object)
        Dim name As String = _tokens(_i).Text
        _i += 1
        If name = "?" Then
            ' Keeps the input objects for which the {condition} holds, each being $_.
            Dim start As Integer = _i
            Dim kept As New List(Of Object)
            For Each item As Object In input
                _i = start + 1
                _variables("_") = item
                If Truthy(Expression()) Then kept.Add(item)
            Next
            _i = start
            Body(False, Nothing)
            Return kept
        End If
        Dim args As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Do Until AtEndOfCommand()
            Dim t As Token = _tokens(_i)
            If t.Kind <> "w"c OrElse Not t.Text.StartsWith("-") OrElse t.Text.Length = 1 Then
                Throw New PowerShellException("A positional parameter cannot be found that accepts argument '" & t.Text & "'.", name, "InvalidArgument", "ParameterBindingException", t.Text, "String")
            End If
            _i += 1
            If t.Text.EndsWith(":") OrElse Not (AtEndOfCommand() OrElse (_tokens(_i).Kind = "w"c AndAlso _tokens(_i).Text.StartsWith("-"))) Then
                args(t.Text.Substring(1).TrimEnd(":"c)) = Primary()
            Else
                args(t.Text.Substring(1)) = True
            End If
        Loop
        If name.Equals("select", StringComparison.OrdinalIgnoreCase) OrElse name.Equals("select-object", StringComparison.OrdinalIgnoreCase) Then
            Return input.SelectMany(Function(item) Elements(Member(item, CStr(args("ExpandProperty"))))).ToList()
        End If
        Return Tenant.Command(_tenant, name, args, Changed)
    End Function

    Private Function Expression() As Object
        Dim v As Object = Comparison()
        Do While At("-and")
            _i += 1
            Dim other As Boolean = Truthy(Comparison())
            v = Truthy(v) AndAlso other
        Loop
        Return v
    End Function

    Private Function Comparison() As Object
        Dim v As Object = Additive()
        For Each op As String In {"-eq", "-like", "-notlike"}
            If At(op) Then
                _i += 1
                Dim other As String = Convert.ToString(Additive())
                Dim text As String = Convert.ToString(v)
                If op.EndsWith("like") Then
                    Return Regex.IsMatch(text, "^" & Regex.Escape(other).Replace("\*", ".*").Replace("\?", ".") & "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline) = (op = "-like")
                End If
                Return text.Equals(other, StringComparison.OrdinalIgnoreCase)
            End If
        Next
        Return v
    End Function

    Private Function Additive() As Object
        Dim v As Object = Unary()
        Do While At("+")
            _i += 1
            v = Plus(v, Unary())
        Loop
        Return v
    End Function

    Private Function Unary() As Object
        If At("!") Then
            _i += 1
            Return Not Truthy(Unary())
        End If
        Return Primary()
    End Function

    ''' <summary>A value, then its .Member and [index] parts.</summary>
    Private Function Primary() As Object
        If _i >= _tokens.Count Then Throw Failure("You must provide a value expression following the operator.")
        Dim t As Token = _tokens(_i)
        _i += 1
        Dim v As Object
        Dim n As Integer
        If t.Kind = "s"c Then
            v = t.Text
        ElseIf t.Kind = "v"c Then
            v = Variable(t.Text)
        ElseIf t.Kind = "w"c Then
            v = If(Integer.TryParse(t.Text, n), CObj(n), t.Text)
        ElseIf t.Text = "(" OrElse t.Text = "$(" Then
            v = Value(Pipeline())
            Expect(")")
        Else
            Throw Failure("Unexpected token '" & t.Text & "' in expression or statement.")
        End If
        Do
            If At(".") Then
                v = Member(v, _tokens(_i + 1).Text)
                _i += 2
            ElseIf At("[") Then
                _i += 1
                Dim index As Integer = CInt(Expression())
                Expect("]")
                ' As in PowerShell, [0] of a single object is that object.
                v = If(TypeOf v Is IList, If(index < CType(v, IList).Count, CType(v, IList)(index), Nothing), If(index = 0, v, Nothing))
            Else
                Return v
            End If
        Loop
    End Function

    Private Function Variable(ByVal name As String) As Object
        If name.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return True
        If name.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return False
        Dim v As Object = Nothing
        _variables.TryGetValue(name, v)
        Return v
    End Function

    ''' <summary>A property or field of that name in any case; on a list, that member of each element.</summary>
    Private Shared Function Member(ByVal v As Object, ByVal name As String) As Object
        If v Is Nothing Then Return Nothing
        If TypeOf v Is IEnumerable AndAlso TypeOf v IsNot String Then Return CType(v, IEnumerable).Cast(Of Object)().SelectMany(Function(x) Elements(Member(x, name))).ToList()
        Dim p As PropertyInfo = v.GetType().GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        If p IsNot Nothing Then Return p.GetValue(v, Nothing)
        Dim f As FieldInfo = v.GetType().GetField(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        Return If(f Is Nothing, Nothing, f.GetValue(v))
    End Function

    Private Shared Function Plus(ByVal a As Object, ByVal b As Object) As Object
        If a Is Nothing Then Return b
        If TypeOf a Is Integer Then Return CInt(a) + CInt(b)
        Return Convert.ToString(a) & Convert.ToString(b)
    End Function

    Private Shared Function Truthy(ByVal v As Object) As Boolean
        If v Is Nothing Then Return False
        If TypeOf v Is Boolean Then Return CBool(v)
        If TypeOf v Is String Then Return CStr(v) <> ""
        If TypeOf v Is Integer Then Return CInt(v) <> 0
        If TypeOf v Is IList Then Return CType(v, IList).Count > 0
        Return True
    End Function

    ''' <summary>What a value sends down a pipeline: the elements of a list, nothing for $null, else itself.</summary>
    Friend Shared Function Elements(ByVal v As Object) As List(Of Object)
        If v Is Nothing Then Return New List(Of Object)
        If TypeOf v Is IEnumerable AndAlso TypeOf v IsNot String Then Return CType(v, IEnumerable).Cast(Of Object)().ToList()
        Return New List(Of Object) From {v}
    End Function

    ''' <summary>A pipeline's output as a value: $null, the one object, or the list.</summary>
    Private Shared Function Value(ByVal items As List(Of Object)) As Object
        If items.Count = 0 Then Return Nothing
        If items.Count = 1 Then Return items(0)
        Return items
    End Function

End Class
