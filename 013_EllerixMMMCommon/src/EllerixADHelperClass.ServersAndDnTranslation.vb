Imports System.Text.RegularExpressions
Imports System.DirectoryServices
Imports Ellerix.CommonClasses.LDAP


Partial Public Class EllerixADHelperClass

    ''' <summary>
    ''' Returns the "rdn" value of the first computer object found directly under the Servers
    ''' container of the given site, read through currentDc, or Nothing when the container has no
    ''' computer objects.
    ''' </summary>
    Public Shared Function ObtainDCfromSiteDn(ByVal groupSiteDn As String, ByVal username As String, ByVal password As String, ByVal domain As String, ByVal currentDc As String) As Object
        Dim searchBase As String
        Dim searchFilter As String
        Dim siteEntry As DirectoryEntry
        Dim searcher As DirectorySearcher = Nothing
        Dim results As SearchResultCollection = Nothing
        Dim dcName As String = Nothing

        searchBase = "Cn=Servers,Cn=Configuration," & groupSiteDn
        searchFilter = "(objectclass=computer)"
        ' Passing True for Is55 makes DoADBind build the bind name as
        ' "cn=<username>,dc=<domain>,cn=admin" and use ServerBind only.
        siteEntry = EllerixADHelper.GetAdObject("LDAP://" & currentDc & "/" & searchBase, domain, username, password, True, False)
        Try
            ' OneLevel limits the search to direct children of the Servers container, so nested
            ' objects are not returned.
            searcher = Ellerix.CommonClasses.LDAP.Common.CreateDirectorySearcher(True, siteEntry, SearchScope.OneLevel, searchFilter, New String() {})
            results = searcher.FindAll()
            If results.Count > 0 Then dcName = GetSRStringProp(results(0), "rdn", vbCr)
        Finally
            ' Disposal runs in reverse order of creation and skips any object that was never
            ' created, so a failure partway through the search still releases the earlier handles.
            If results IsNot Nothing Then results.Dispose()
            If searcher IsNot Nothing Then searcher.Dispose()
            If siteEntry IsNot Nothing Then siteEntry.Dispose()
        End Try
        Return dcName
    End Function

    ''' <summary>
    ''' Adds memberDn to the group's multi-valued member attribute and commits it at once. It
    ''' returns True on success and False when the directory raises a COMException; any other
    ''' exception propagates to the caller.
    ''' </summary>
    Public Shared Function AddDnToGroup(ByVal groupDn As String, ByVal memberDn As String, ByVal domainController As String, ByVal domain As String, ByVal username As String, ByVal password As String) As Boolean
        Dim groupEntry As DirectoryEntry = Nothing
        Dim added As Boolean = False
        Try
            groupEntry = EllerixADHelper.GetAdObject("LDAP://" & domainController & "/" & groupDn, domain, username, password, True, False)
            ' Add appends to the attribute's existing values instead of replacing them, so current
            ' members are kept.
            groupEntry.Properties("member").Add(memberDn)
            groupEntry.CommitChanges()
            added = True
        Catch ex As System.Runtime.InteropServices.COMException
            added = False
        Finally
            If groupEntry IsNot Nothing Then groupEntry.Dispose()
        End Try
        Return added
    End Function

    Partial Public Class EllerixADHelper

        ''' <summary>
        ''' Finds the first server in list order whose ServerName or LegDN equals ServerName,
        ''' ignoring case. It returns Nothing for a Nothing list, an empty name or no match.
        ''' </summary>
        Public Shared Function Get2010OrHigherServer(ByVal ServerName As String, ByVal Ex2010Servers As List(Of EX2010Server)) As EX2010Server

            If Ex2010Servers Is Nothing Then
                Return Nothing
            End If

            ' In Visual Basic a Nothing string compares equal to String.Empty with "=", so a
            ' Nothing name also returns here.
            If (ServerName = String.Empty) Then
                Return Nothing
            End If

            For Each item In Ex2010Servers
                If item.ServerName.Equals(ServerName, StringComparison.InvariantCultureIgnoreCase) OrElse item.LegDN.Equals(ServerName, StringComparison.CurrentCultureIgnoreCase) Then
                    Return item
                End If
            Next

            Return Nothing

        End Function


        ''' <summary>
        ''' Returns the first CAS server whose MemberofADSite matches Site, ignoring case, or
        ''' Nothing when the list is Nothing, the site is empty, no CAS server exists or none is in
        ''' that site.
        ''' </summary>
        Public Shared Function Get2010CASServerbySite(ByVal Site As String, ByVal Ex2010Servers As List(Of EX2010Server)) As EX2010Server

            If Ex2010Servers Is Nothing Then
                Return Nothing
            End If

            If (Site = String.Empty) Then
                Return Nothing
            End If
            ' The CAS servers are copied into a separate list first, so the site match only ever
            ' sees servers with IsCASServer set.
            Dim CASServers As New List(Of EX2010Server)
            For Each item In Ex2010Servers
                If item.IsCASServer Then
                    CASServers.Add(item)
                End If
            Next
            If CASServers.Count = 0 Then
                Return Nothing
            End If
            For Each item In CASServers
                If item.MemberofADSite.Equals(Site, StringComparison.InvariantCultureIgnoreCase) Then
                    Return item
                End If
            Next
            CASServers.Clear()
            Return Nothing

        End Function

        ''' <summary>
        ''' Finds a database by name, ignoring case. A "cn=" form is reduced to the bare name, so
        ''' "CN=DB01" becomes "db01" and matches an item named "DB01".
        ''' </summary>
        Public Shared Function GetExchange2010OrHigherDatabaseByName(ByVal DatabaseName As String, ByVal Databases As List(Of Ex2010Database)) As Ex2010Database

            If Databases Is Nothing Then
                Return Nothing
            End If

            If (DatabaseName = String.Empty) Then
                Return Nothing
            End If

            Dim DatabaseExchangeLegacyDN As String = String.Empty
            If (DatabaseName.StartsWith("cn=", StringComparison.CurrentCultureIgnoreCase)) Then
                ' Replace removes every "cn=" in the lowercased string, not only the leading one.
                DatabaseExchangeLegacyDN = DatabaseName.ToLower().Replace("cn=", "")
            Else
                DatabaseExchangeLegacyDN = DatabaseName
            End If

            For Each item In Databases
                ' Both sides are lowercased, so the comparison ignores case whether or not the
                ' prefix was stripped.
                If (item.Name.ToLower = DatabaseExchangeLegacyDN.ToLower) Then
                    Return item
                End If
            Next

            Return Nothing

        End Function

        ''' <param name="ServerName">Server Name or Server Legacydn</param>
        Public Shared Function IS2010CasServer(ByVal ServerName As String, ByVal Ex2010Servers As List(Of EX2010Server)) As Boolean

            ' Returns True only when a server with the same ServerName has IsCASServer set. The
            ' match uses ServerName alone; LegDN is not compared here.
            If Ex2010Servers Is Nothing Then
                Return False
            End If

            If (ServerName = String.Empty) Then
                Return False
            End If

            For Each item In Ex2010Servers
                If item.ServerName.Equals(ServerName, StringComparison.InvariantCultureIgnoreCase) Then
                    If item.IsCASServer = True Then
                        Return True
                    Else
                        ' The loop stops at the first name match, so a non-CAS match returns False
                        ' even if a later entry with the same name is a CAS server.
                        Exit For
                    End If
                End If
            Next

            Return False

        End Function

        ''' <summary>
        ''' Replaces characters not allowed in a SamAccountName with the configured replacement
        ''' string. Inputs over 20 characters return Nothing and set onError, and a Nothing input is
        ''' returned as Nothing.
        ''' </summary>
        Public Shared Function CleanSamAccountName(ByVal inputStr As String, Optional ByRef onError As String = Nothing, Optional ByVal IsAliasNotSamAccountName As Boolean = False) As String

            Try
                ' The length limit is checked before any replacement, so the result can be longer
                ' than 20 characters when the replacement string is longer than one character.
                If inputStr.Length > 20 Then
                    onError = "SamAccountName is larger than 20 characters"
                    Return Nothing
                End If
                ' The replacement text comes from the "DefaultReplaceCharForSamAccountName"
                ' application setting and is used for every character replaced below.
                Dim _defaultReplaceCharthatreplacenotvalidchar As String = HelperClass.ObtainAppSetting("DefaultReplaceCharForSamAccountName", HelperClass.AppSettingType.STRINGTYPE, "Control", False, "")

                inputStr = inputStr.Replace("*", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace("=", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace("+", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace("[", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace("]", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace("\", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace("|", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace(";", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace(":", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace("""", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace(",", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace("<", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace(">", _defaultReplaceCharthatreplacenotvalidchar)

                ' Dots are replaced only when IsAliasNotSamAccountName is True; otherwise they are
                ' kept.
                If IsAliasNotSamAccountName = True Then
                    inputStr = inputStr.Replace(".", _defaultReplaceCharthatreplacenotvalidchar)
                End If

                inputStr = inputStr.Replace("/", _defaultReplaceCharthatreplacenotvalidchar)
                inputStr = inputStr.Replace("?", _defaultReplaceCharthatreplacenotvalidchar)
            Catch ex As Exception

            End Try

            ' When an exception is swallowed, the string is returned with only the replacements
            ' made before the failure.
            Return inputStr

        End Function

        ''' <summary>
        ''' Checks that dn has the form
        ''' "/o=&lt;org&gt;/ou=&lt;site&gt;/cn=Recipients/cn=&lt;alias&gt;" with each part
        ''' non-empty, ignoring case. For example, "/o=Org/ou=Site/cn=Recipients/cn=jdoe" passes.
        ''' </summary>
        Public Shared Function IsValidX500dn(ByVal dn As String) As Boolean

            ' The class "[ -ÿ]" takes any character from space to U+00FF, which includes "/", so a
            ' segment value may itself contain slashes.
            Dim x500Pattern As String = "^/o=(?<orgname>[ -ÿ]+)/ou=(?<site>[ -ÿ]+)/cn=Recipients/cn=(?<alias>[ -ÿ]+)$"
            Dim x500RegexOptions As RegexOptions = Text.RegularExpressions.RegexOptions.IgnoreCase Or RegexOptions.Singleline
            Return Regex.Match(dn, x500Pattern, x500RegexOptions).Success

        End Function

        ''' <summary>
        ''' Rebuilds inputStr with the single character captured by the named group replGrp in each
        ''' match replaced by its two-digit hex code. The code is prefixed with a backslash unless
        ''' ignoreBackSlash is True. For example, a comma in "a,b" with ignoreBackSlash False gives
        ''' "a\2Cb".
        ''' </summary>
        Private Shared Function EncodeTokenIntoHexByPattern(ByVal inputStr As String, ByVal pattern As String, ByVal replGrp As String, Optional ByVal ignoreBackSlash As Boolean = True, Optional ByVal regexOptions As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline) As String

            ' The match uses fixed IgnoreCase and Singleline options; the regexOptions argument is
            ' not passed to it.
            Dim _match As MatchCollection = Regex.Matches(inputStr, pattern, Text.RegularExpressions.RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim _x As New Text.StringBuilder
            If _match.Count > 0 Then
                Dim _orgPos As Integer = 0
                For Each _itm As Match In _match
                    Dim _pos As Integer = _itm.Groups(replGrp).Captures(0).Index
                    Dim _match2Repl As String = _itm.Groups(replGrp).Value
                    ' The text copied is everything from the end of the previous replaced
                    ' character up to this capture, so the parts between matches are kept
                    ' unchanged.
                    _x.Append(inputStr.Substring(_orgPos, _pos - _orgPos))
                    If ignoreBackSlash Then
                        _x.Append(Asc(_itm.Groups(replGrp).Value).ToString("X2"))
                    Else
                        _x.Append("\")
                        _x.Append(Asc(_itm.Groups(replGrp).Value).ToString("X2"))
                    End If
                    ' Advancing by exactly one position assumes the captured group is a single
                    ' character, which both patterns in TranslateToken guarantee.
                    _orgPos = _itm.Groups(replGrp).Captures(0).Index + 1
                Next
                _x.Append(inputStr.Substring(_orgPos, inputStr.Length - _orgPos))
            Else
                _x.Append(inputStr)
            End If
            Return _x.ToString
        End Function

        ''' <summary>
        ''' Escapes one RDN value for use in a DN and returns Nothing for Nothing or empty input and
        ''' String.Empty if encoding fails. A leading space or "#" becomes "\20" or "\23", an
        ''' unescaped trailing space becomes "\20", and special characters become backslash-hex
        ''' codes.
        ''' </summary>
        Public Shared Function TranslateToken(ByVal inputStr As String) As String

            If (inputStr Is Nothing) OrElse (inputStr = "") Then Return Nothing

            If inputStr.StartsWith(" ") Then
                inputStr = "\" & Asc(" ").ToString("X2") & inputStr.Substring(1)
            ElseIf inputStr.StartsWith("#") Then
                inputStr = "\" & Asc("#").ToString("X2") & inputStr.Substring(1)
            End If
            ' A trailing space already escaped as "\ " is left alone, so escaping it twice is
            ' avoided.
            If (inputStr.EndsWith(" ")) AndAlso Not inputStr.EndsWith("\ ") Then inputStr = inputStr.Substring(0, inputStr.Length - 1) & "\20"
            ' Values without any of these special characters or line breaks return here. A
            ' backslash alone does not trigger the later encoding.
            If Not Regex.IsMatch(inputStr, "[/<>;""=,+\r\n]") Then
                Return inputStr
            End If

            Try
                ' The first pass handles characters already escaped with a backslash: it replaces
                ' only the character with its hex code and keeps the existing backslash, so "a\,b"
                ' becomes "a\2Cb" and "\\" becomes "\5C".
                inputStr = EncodeTokenIntoHexByPattern(inputStr, "(?<=\\)(?<reserved>[/<>;""=,+\r\n])|(?<=\\)(?<reserved>\\)(?![/<>;""=,+\r\n])", "reserved", True, Text.RegularExpressions.RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                ' The second pass escapes what is left: an unescaped special character gets "\"
                ' plus hex, and a backslash not followed by two hex digits becomes "\5C".
                ' Sequences such as "\2C" from the first pass or "\20" from above are left alone.
                Return EncodeTokenIntoHexByPattern(inputStr, "(?<!\\)(?<reserved>[/<>;""=,+\r\n])|(?<reserved>\\)(?![0-9a-f]{2})", "reserved", False, Text.RegularExpressions.RegexOptions.IgnoreCase Or RegexOptions.Singleline)

            Catch _ex As Exception
                ' String.Empty here makes TranslateDNPath reject the RDN with an
                ' ArgumentException.
                Return String.Empty
            End Try
        End Function

        Public Shared Function ExtractDN(ByVal inputStr As String, ByRef server As String, ByRef port As String, ByRef connectionType As String) As String
            ExtractDN = ""
            ' The whole prefix is optional, so a bare DN also matches, and the connection type is
            ' upper-cased below whatever case the input used.
            Dim pattern1 As String = "(?:^(?<ConnType>LDAP|GC)://(?:(?<server>[\w!@#$%^&()-_'{}.~]+?)(?::(?<port>\d+))?/)?)?(?<dn>(?:CN|OU|DC|O|STREET|L|ST|C|UID)=.+)"
            Dim _myRegexOptions As New Text.RegularExpressions.RegexOptions
            _myRegexOptions = Text.RegularExpressions.RegexOptions.IgnoreCase Or RegexOptions.Singleline
            Dim _match As Match = Regex.Match(inputStr, pattern1, _myRegexOptions)
            If _match.Success Then
                ExtractDN = _match.Groups("dn").Value
                If _match.Groups("ConnType").Success Then
                    connectionType = _match.Groups("ConnType").Value.ToUpper
                End If
                If _match.Groups("server").Success Then
                    server = _match.Groups("server").Value
                End If
                If _match.Groups("port").Success Then
                    port = _match.Groups("port").Value
                End If
            Else
                Throw New ArgumentException("ObjectDN parameter is invalid in ExtractADSPrefix")
            End If

        End Function

        Public Shared Function TranslateDNPath(ByVal inputStr As String) As String
            Dim token As String
            Dim cachedReaders As Regex
            Dim resBuilder As Text.StringBuilder
            Dim resVal As MatchCollection
            Dim reservedTokens As String = "DC|CN|OU|O|STREET|L|ST|C|UID"
            ' A value runs lazily from "KEY=" up to the next comma that is directly followed by
            ' another known key and "=", or to the end. A comma inside a value such as "Smith,
            ' John" therefore stays in the value and is escaped instead of being treated as a
            ' separator.
            Dim pattern As String = String.Format("(?<=(?:,|^)(?<precede>{0})=).+?(?:(?=,(?:{0})=)|$)", reservedTokens)
            Dim server As String = ""
            Dim port As String = ""
            Dim connectionType As String = ""
            Dim adsPrefix As String
            Dim bindPath As String
            ' ExtractDN throws for input without a recognised key, and that exception propagates
            ' from here.
            bindPath = ExtractDN(inputStr, server, port, connectionType)
            adsPrefix = ""
            If connectionType <> "" Then
                adsPrefix = String.Format("{0}://", connectionType)
                If server <> "" Then
                    adsPrefix = adsPrefix & String.Format("{0}", server)
                    If port <> "" Then
                        adsPrefix = adsPrefix & String.Format(":{0}", port)
                    End If
                    adsPrefix = adsPrefix & "/"
                End If
            End If
            Try
                cachedReaders = New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline)
                resVal = cachedReaders.Matches(bindPath)
                resBuilder = New Text.StringBuilder("")
                If resVal.Count > 0 Then
                    For Each resItm As Match In resVal
                        token = TranslateToken(resItm.Value)
                        If String.IsNullOrEmpty(token) Then
                            ' An RDN whose value cannot be encoded stops the whole translation
                            ' instead of being dropped from the result.
                            Throw New ArgumentException(String.Format("TranslateDNPath: invalid RDN {0}", resItm.Value))
                        End If
                        If resBuilder.Length > 0 Then
                            ' The key is written back as it appeared in the input, and commas are
                            ' added only between RDNs.
                            resBuilder.Append(String.Format(",{0}={1}", resItm.Groups("precede").Value, token))
                        Else
                            resBuilder.Append(String.Format("{0}={1}", resItm.Groups("precede").Value, token))
                        End If
                    Next
                End If
            Catch ex As Exception
                Throw ex
            End Try
            ' If the pattern finds no RDN, only the prefix is returned.
            Return adsPrefix & resBuilder.ToString
        End Function


        Private Shared Function DoADBind(ByVal Username As String, ByVal password As String, ByVal domain As String, ByVal BindOptions As DirectoryServices.AuthenticationTypes, ByVal Connectionstring As String, ByVal is55 As String) As DirectoryServices.DirectoryEntry
            Dim adobject As System.DirectoryServices.DirectoryEntry
            Dim bindstring As String

            If CBool(is55) Then
                bindstring = "cn=" & Username & ",dc=" & domain & ",cn=admin"
                BindOptions = AuthenticationTypes.ServerBind
            Else
                bindstring = domain & "\" & Username
            End If

            ' With an empty username or domain, the entry is created from the path only and uses
            ' the current process's security context.
            If Username = String.Empty Or domain = String.Empty Then
                adobject = New System.DirectoryServices.DirectoryEntry(Connectionstring)
            Else
                If Not Connectionstring.StartsWith("LDAP://cn=", StringComparison.OrdinalIgnoreCase) Then
                    'without serverbind it does not work 
                    adobject = New System.DirectoryServices.DirectoryEntry(Connectionstring, bindstring, password, BindOptions Or AuthenticationTypes.ServerBind)
                Else
                    adobject = New System.DirectoryServices.DirectoryEntry(Connectionstring, bindstring, password, BindOptions)
                End If
            End If
            ' Reading NativeGuid forces the lazily created DirectoryEntry to bind now, so a bad
            ' path or credentials throw inside GetAdObject's retry logic instead of at first use.
            ' This is skipped for GC paths and in is55 mode.
            If Not Connectionstring.Contains("GC://") Then
                If Not CBool(is55) Then
                    Dim guid As String = adobject.NativeGuid
                End If
            End If

            Return adobject

        End Function

        ''' <summary>
        ''' Binds to an object in up to three attempts: the path as given, then the path re-escaped
        ''' by TranslateDNPath, then the same path with Encryption added to the options. Each
        ''' failure is appended to UnhandledExceptions.txt in the application folder. Only the third
        ''' failure sets refEx and returns Nothing, and an empty ObjectDN returns Nothing without
        ''' setting refEx.
        ''' </summary>
        Public Shared Function GetAdObject(ByVal ObjectDN As String, Optional ByVal domain As String = "", Optional ByVal Username As String = "", Optional ByVal Password As String = "", Optional ByVal Is55 As Boolean = False, Optional ByVal ServerLessBind As Boolean = False, Optional ByRef refEx As Exception = Nothing) As System.DirectoryServices.DirectoryEntry

            If ObjectDN = String.Empty Then
                Return Nothing
            End If

            Dim adobject As System.DirectoryServices.DirectoryEntry = Nothing
            Dim bindstring As String


            Dim BindOptions As System.DirectoryServices.AuthenticationTypes = System.DirectoryServices.AuthenticationTypes.Secure
            ' ServerLessBind adds ReadonlyServer to the Secure option used in every attempt.
            If ServerLessBind = True Then
                BindOptions = System.DirectoryServices.AuthenticationTypes.Secure Or AuthenticationTypes.ReadonlyServer
            End If

            If ObjectDN.Contains("LDAP://") Or ObjectDN.Contains("GC://") Then
                bindstring = ObjectDN
            Else
                bindstring = "LDAP://" & ObjectDN
            End If

            Try
                GetAdObject = DoADBind(Username, Password, domain, BindOptions, bindstring, Is55)
            Catch ex As Exception
                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: EllerixADHelper.GetAdObject" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
                GoTo TryNext
            End Try

            ' Reaching this line means the first attempt succeeded; the bound entry is already the
            ' function's return value.
            Exit Function

TryNext:
            Try
                ' If TranslateDNPath throws, bindstring keeps its previous value, so the third
                ' attempt retries the original path.
                bindstring = TranslateDNPath(bindstring)
                GetAdObject = DoADBind(Username, Password, domain, BindOptions, bindstring, Is55)
            Catch ex As Exception
                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: EllerixADHelper.GetAdObject" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
                GoTo TryNext2
            End Try

            Exit Function

TryNext2:

            Try
                ' Encryption is added to the options used in the earlier attempts, so the third
                ' attempt also keeps Secure and any ReadonlyServer flag.
                BindOptions = BindOptions Or AuthenticationTypes.Encryption
                GetAdObject = DoADBind(Username, Password, domain, BindOptions, bindstring, Is55)
            Catch ex As Exception
                System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: EllerixADHelper.GetAdObject" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
                refEx = ex
                Return Nothing
            End Try

        End Function


        ''' <summary>
        ''' Reads ActiveSync mailbox policies stored under the Exchange organisation and returns
        ''' them as ExActiveSyncPolicy objects. It returns Nothing when the organisation DN is empty
        ''' or unreadable, the container cannot be bound, or no policy is found, never an empty
        ''' list.
        ''' </summary>
        Public Shared Function GetActiveSynchPolicies(ByVal adinfo As Ellerix.MMMCommon.DomainObjects.ADEnvironment, Optional ByVal Domain As String = "", Optional ByVal Username As String = "", Optional ByVal password As String = "") As ArrayList

            Dim result As ArrayList = Nothing
            Try
                If adinfo.ExchangeOrgInfo.DistinguishedName = String.Empty Then
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try

            Dim dn As String = adinfo.DomainController.DomainControllerName & "/" & EnumAndConstant.ASyncMailboxPoliciesLocation & adinfo.ExchangeOrgInfo.DistinguishedName
            Dim search As DirectoryServices.DirectoryEntry = GetAdObject(dn, Domain, Username, password, False)
            If search Is Nothing Then Return Nothing

            Dim arrList As New ArrayList

            For Each x As DirectoryServices.DirectoryEntry In search.Children

                Try
                    ' Only children whose schema class name contains the policy class constant are
                    ' read; other children are skipped.
                    If x.SchemaClassName.Contains(EnumAndConstant.ASynchPolicySchemaClass) Then

                        Dim policy As New ExActiveSyncPolicy
                        policy.distinguishedName = x.Properties("distinguishedName").Value
                        policy.PolicyName = x.Properties("name").Value
                        policy.whenChanged = x.Properties("whenChanged").Value
                        policy.whenCreated = x.Properties("whenCreated").Value

                        ' Each optional attribute is read in its own Try, so a missing or
                        ' unreadable value leaves that field at its default while the rest of the
                        ' policy is still filled.
                        Try
                            policy.msExchMobileDeviceNumberOfPreviousPasswordsDisallowed = EllerixADHelperClass.GetProp(x, "msExchMobileDeviceNumberOfPreviousPasswordsDisallowed", False)
                        Catch ex As Exception
                        End Try

                        Try
                            policy.msExchMobileDevicePasswordExpiration = EllerixADHelperClass.GetProp(x, "msExchMobileDevicePasswordExpiration", False)
                        Catch ex As Exception
                        End Try

                        Try
                            policy.msExchMobileMaxDevicePasswordFailedAttempts = EllerixADHelperClass.GetProp(x, "msExchMobileMaxDevicePasswordFailedAttempts", False)
                        Catch ex As Exception
                        End Try

                        Try
                            policy.msExchMobileMaxInactivityTimeDeviceLock = EllerixADHelperClass.GetProp(x, "msExchMobileMaxInactivityTimeDeviceLock", False)
                        Catch ex As Exception
                        End Try

                        Try
                            policy.msExchMobileMinDevicePasswordLength = EllerixADHelperClass.GetProp(x, "msExchMobileMinDevicePasswordLength", False)
                        Catch ex As Exception
                        End Try

                        ' msExchMobileMailboxPolicyBL
                        Try
                            Dim vals As Object = EllerixADHelperClass.GetProp(x, "msExchMobileMailboxPolicyBL", False)
                            ' A multi-valued back-link gives an array copied element by element,
                            ' and a single value gives a one-item list. When the value is Nothing
                            ' or an empty array, AssociatedRecipients is not assigned at all.
                            If Not vals Is Nothing Then
                                If TypeOf vals Is Array Then
                                    If vals.length > 0 Then
                                        policy.AssociatedRecipients = New ArrayList
                                        For Each item In vals
                                            policy.AssociatedRecipients.Add(item)
                                        Next
                                    End If
                                Else
                                    policy.AssociatedRecipients = New ArrayList
                                    policy.AssociatedRecipients.Add(vals)
                                End If
                            End If
                        Catch ex As Exception
                            ' A read failure leaves an empty recipient list rather than an
                            ' unassigned one.
                            policy.AssociatedRecipients = New ArrayList
                        End Try

                        ' Any exception earlier in this child, including in the four required
                        ' properties, skips the Add, so that policy is left out of the result.
                        arrList.Add(policy)

                    End If
                Catch ex As Exception

                End Try

            Next

            Try
                search.Close()
            Catch ex As Exception
            End Try

            If Not arrList Is Nothing Then
                ' An empty list is turned into Nothing, so callers test for Nothing rather than
                ' Count = 0.
                If (arrList.Count = 0) Then
                    result = Nothing
                Else
                    result = arrList
                End If
            Else

            End If

            Return result

        End Function


    End Class

End Class
