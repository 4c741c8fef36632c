' Stand-in for the MSOnline service behind MSOLProxy.exe: the tenant (company, domains, licence
' SKUs, subscriptions, users) is kept in a plain XML file, msol.xml beside the program or the file
' that the environment variable ELLERIX_MSOL names, and the MSOnline commands read and change it.
Imports System.IO
Imports System.Reflection
Imports System.Text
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
    ''' Runs one MSOnline command line (name, then -Name value, -Name:value or -Switch arguments;
    ''' values quoted, bare or $variables) and returns what the command writes out.
    ''' </summary>
    Public Shared Function Run(ByVal script As String, ByVal variables As Dictionary(Of String, Object)) As List(Of Object)
        Dim args As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim name As String = Parse(script, variables, args)

        Dim t As Tenant
        Using fs As New FileStream(FilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
            t = CType(_serializer.Deserialize(fs), Tenant)
        End Using

        Dim result As New List(Of Object)
        Dim changed As Boolean = False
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
            Case Else
                Throw New PowerShellException("The term '" & name & "' is not recognized as the name of a cmdlet, function, script file, or operable program.", name, "ObjectNotFound", "CommandNotFoundException", name, "String")
        End Select

        If changed Then
            Using fs As New FileStream(FilePath, FileMode.Create, FileAccess.Write, FileShare.None)
                _serializer.Serialize(fs, t)
            End Using
        End If

        Return result
    End Function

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

    ''' <summary>
    ''' Splits the command line into the command name and its arguments. A switch gets the value
    ''' True. Anything beyond a single command (pipelines, blocks, assignments, several lines) is
    ''' refused.
    ''' </summary>
    Private Shared Function Parse(ByVal script As String, ByVal variables As Dictionary(Of String, Object), ByVal args As Dictionary(Of String, Object)) As String
        Dim tokens As New List(Of Object)
        Dim isParameter As New List(Of Boolean)
        Dim i As Integer = 0
        Dim text As String = script.Trim()

        Do While i < text.Length
            Dim c As Char = text(i)
            If Char.IsWhiteSpace(c) AndAlso c <> vbLf AndAlso c <> vbCr Then
                i += 1
            ElseIf "'‘’".IndexOf(c) >= 0 OrElse c = """"c Then
                Dim quotes As String = If(c = """"c, """", "'‘’")
                Dim value As New StringBuilder
                i += 1
                Do
                    If i >= text.Length Then Throw Unsupported(script)
                    If quotes.IndexOf(text(i)) >= 0 Then
                        If i + 1 < text.Length AndAlso quotes.IndexOf(text(i + 1)) >= 0 Then
                            value.Append(text(i))
                            i += 2
                        Else
                            i += 1
                            Exit Do
                        End If
                    Else
                        value.Append(text(i))
                        i += 1
                    End If
                Loop
                tokens.Add(value.ToString())
                isParameter.Add(False)
            ElseIf "|;{}()=@,".IndexOf(c) >= 0 OrElse c = vbLf OrElse c = vbCr Then
                Throw Unsupported(script)
            Else
                Dim start As Integer = i
                Do While i < text.Length AndAlso Not Char.IsWhiteSpace(text(i)) AndAlso "'‘’""|;{}()=@,".IndexOf(text(i)) < 0
                    i += 1
                Loop
                Dim word As String = text.Substring(start, i - start)
                If word.StartsWith("-") AndAlso tokens.Count <> 0 Then
                    Dim colon As Integer = word.IndexOf(":"c)
                    If colon > 0 Then
                        tokens.Add(word.Substring(1, colon - 1))
                        isParameter.Add(True)
                        tokens.Add(WordValue(word.Substring(colon + 1), variables))
                        isParameter.Add(False)
                    Else
                        tokens.Add(word.Substring(1))
                        isParameter.Add(True)
                    End If
                Else
                    tokens.Add(If(tokens.Count = 0, word, WordValue(word, variables)))
                    isParameter.Add(False)
                End If
            End If
        Loop

        If tokens.Count = 0 OrElse TypeOf tokens(0) IsNot String OrElse CStr(tokens(0)).StartsWith("$") Then Throw Unsupported(script)

        Dim n As Integer = 1
        Do While n < tokens.Count
            If Not isParameter(n) Then
                Throw New PowerShellException("A positional parameter cannot be found that accepts argument '" & CStr(tokens(n)) & "'.", CStr(tokens(0)), "InvalidArgument", "ParameterBindingException", CStr(tokens(n)), "String")
            End If
            If n + 1 < tokens.Count AndAlso Not isParameter(n + 1) Then
                args(CStr(tokens(n))) = tokens(n + 1)
                n += 2
            Else
                args(CStr(tokens(n))) = True
                n += 1
            End If
        Loop

        Return CStr(tokens(0))
    End Function

    Private Shared Function WordValue(ByVal word As String, ByVal variables As Dictionary(Of String, Object)) As Object
        If Not word.StartsWith("$") Then Return word
        Dim name As String = word.Substring(1)
        If name.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return True
        If name.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return False
        If name.Equals("null", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim value As Object = Nothing
        variables.TryGetValue(name, value)
        Return value
    End Function

    Private Shared Function Unsupported(ByVal script As String) As PowerShellException
        Return New PowerShellException("The MSOnline session process runs one command per call; this script is not run: " & script, "", "ParserError", "ParseException", script, "String")
    End Function

End Class
