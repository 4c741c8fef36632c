' Creates Active Directory user accounts from source directory entries, reads display-property
' mappings from application settings, and reads naming contexts and the Exchange schema version
' from a domain controller. CreateUser2 works out the target CN and sAMAccountName and calls
' CreateAccount. CreateAccount commits the new object, then sets its password and account control
' in a second commit. CreateUser2 then writes DisplayName and userPrincipalName, and finally a
' description on dry-run and intra-org copies. Get55DisplayProps and GetADDisplayProps pick a
' delimited mapping string and hand it to ParseDirProps, and GetConfigNamingContextDn delegates to
' GetNamingContextFromRootDse. The serializable classes hold Exchange organization and admin group
' data, and ServiceWatcher reports on a monitored service host.
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.DirectoryServices
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.MMMCommon.ExceptionHandling
Imports Ellerix.MMMCommon.DomainObjects
Imports System.ServiceProcess
Imports System.Threading
Imports System.IO

Partial Public Class EllerixADHelperClass

    Partial Public Class EllerixADHelper
        ''' <summary>
        ''' Creates the user in two commits, because setPassword can only be invoked on an object
        ''' that already exists on the server. Returns the committed entry, which the caller then
        ''' owns. Every failure reaches the caller as an MmmException.
        ''' </summary>
        Public Shared Function CreateAccount(ByVal ContainerDE As DirectoryEntry, ByVal CN As String, ByVal SamAccountName As String, ByVal IsDryRun As Boolean, Optional ByVal ADAccountStatus As UserStatus = UserStatus.Enable) As DirectoryEntry

            ' Assigned only inside the first Try; every Catch there throws, so the second Try runs
            ' only with UserRes set.
            Dim UserRes As DirectoryEntry

            Try

                ' Adds the RDN prefix when it is missing, ignoring case: "Jane Doe" becomes
                ' "cn=Jane Doe", while "CN=Jane Doe" is left alone. The value is not escaped here,
                ' so callers must pass an already escaped name.
                If Not CN.StartsWith("cn=", StringComparison.OrdinalIgnoreCase) Then
                    CN = "cn=" & CN
                End If

                ' Add only builds the entry in the local cache; nothing reaches the server until
                ' CommitChanges.
                UserRes = ContainerDE.Children.Add(CN, "user")
                UserRes.Properties("SamAccountName").Value = SamAccountName

                ' A name that is already taken surfaces here as a DirectoryServicesCOMException
                ' whose ErrorCode equals ObjectAlreadyExist.
                UserRes.CommitChanges()

            Catch ex As DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = EnumAndConstant.ErrorCode.ObjectAlreadyExist
                ' The message depends on the prefix CreateUser2 puts on the account name: "DRU_"
                ' for dry runs, "PHU_" for intra-org copies, and anything else falls to the
                ' general message.
                If SamAccountName.StartsWith("DRU_") Then
                    Throw New MmmException(String.Format(MmmException.UserAlreadyExistInTargetDryRun, SamAccountName))
                ElseIf SamAccountName.StartsWith("PHU_") Then
                    Throw New MmmException(String.Format(MmmException.UserAlreadyExistInTargetItraOrg, SamAccountName))
                Else
                    Throw New MmmException(String.Format(MmmException.UserAlreadyExistInTarget, SamAccountName))
                End If
            Catch ex As DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = EnumAndConstant.ErrorCode.ServerIsUnwillingToProcessRequest
                Throw New MmmException(MmmException.ServerUnwillingToProcessRequest)
            Catch ex As Exception
                Throw New MmmException(ex.Message.ToString, ex)
            End Try

            Try


                ' Runs only after the first commit succeeded; the object created there stays in
                ' the directory if this block throws.
                UserRes.Invoke("setPassword", DefaultPasswordCreatedAccounts)
                ' Written after the password so the account already has one when its control flags
                ' are stored; callers that omit the argument get UserStatus.Enable.
                UserRes.Properties("userAccountControl").Value = ADAccountStatus
                UserRes.CommitChanges()

            Catch ex As DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = EnumAndConstant.ErrorCode.ServerIsUnwillingToProcessRequest
                Throw New MmmException(MmmException.ServerUnwillingToProcessRequest)
            Catch ex As Exception
                Throw New MmmException(ex.Message.ToString, ex)

            End Try

            Return UserRes

        End Function

        ''' <summary>
        ''' Returns False without touching the directory when the source or container is Nothing.
        ''' Otherwise it returns True or throws. newUser receives the created entry so the caller
        ''' can keep working with it.
        ''' </summary>
        Public Shared Function CreateUser2(ByVal TargetCredentials As ADEnvironment, ByVal containerDE As DirectoryEntry, ByVal sourceDirEntry As DirectoryEntry, ByVal IsIntraOrg As Boolean, ByVal IsDryRun As Boolean, Optional ByVal Is55Source As Boolean = False, Optional ByRef newUser As DirectoryEntry = Nothing) As Boolean
            If sourceDirEntry Is Nothing Then Return False
            If containerDE Is Nothing Then Return False
            Dim cn, furl As String
            cn = String.Empty
            furl = String.Empty
            Try
                ' For these sources the name comes from cn, falling back to uid, and is escaped
                ' here. DN-based sources keep the escaping already present in their DN.
                If Is55Source Then
                    If Not GetStringProp(sourceDirEntry, "cn", vbCr) = "" Then
                        furl = GetStringProp(sourceDirEntry, "cn", vbCr)
                    Else
                        furl = GetStringProp(sourceDirEntry, "uid", vbCr)
                    End If
                    If furl = String.Empty Then Throw New Exception("Could not create new windows account. The CN values is unknown")
                    ' The backslash is escaped first so the backslashes added by the later
                    ' replacements are not doubled. For example "Smith, John" becomes "Smith\,
                    ' John".
                    furl = furl.Replace("\", "\\")
                    furl = furl.Replace(",", "\,")
                    furl = furl.Replace("#", "\#")
                    furl = furl.Replace("=", "\=")
                    furl = furl.Replace("<", "\<")
                    furl = furl.Replace(">", "\>")
                    furl = furl.Replace("""", "\""")
                    furl = furl.Replace(";", "\;")
                    furl = furl.Replace("+", "\+")
                    furl = furl.Replace("/", "\/")

                Else
                    ' Takes the value of the first RDN: text after the first "attr=" up to the
                    ' first unescaped comma that starts another "attr=" or the end. "CN=Smith\,
                    ' John,OU=Users,DC=example,DC=com" gives "Smith\, John". If distinguishedName
                    ' is empty, furl stays empty.
                    If Not GetStringProp(sourceDirEntry, "distinguishedName", vbCr) = "" Then
                        furl = GetStringProp(sourceDirEntry, "distinguishedName", vbCr)
                        furl = Regex.Match(furl, "(?<=[a-zA-Z][a-zA-Z0-9-]*=|(?:[0-9]\.?)+=)..*?(?=(?<!\\),(?:[a-zA-Z][a-zA-Z0-9-]*=|(?:[0-9]\.?)+=)|$)").Value
                    End If
                End If


                ' Dry run wins when both flags are set. A dry run with furl "Smith\, John" gives
                ' "cn=DRYRUNUSER_Smith\, John".
                If IsDryRun Then
                    cn = "cn=DRYRUNUSER_" & furl
                ElseIf IsIntraOrg Then
                    cn = "cn=INTRAORG_" & furl
                Else
                    cn = "cn=" & furl

                End If

                Dim samAccount As String
                Dim errInfo As String = Nothing
                ' CleanSamAccountName returns an empty result with errInfo filled in when the name
                ' can't be used. That text is thrown here and wrapped into an MmmException by the
                ' outer Catch.
                If Is55Source Then
                    samAccount = CleanSamAccountName(GetStringProp(sourceDirEntry, "uid", vbCr), errInfo, False)
                Else
                    samAccount = CleanSamAccountName(GetStringProp(sourceDirEntry, "sAMAccountName", vbCr), errInfo, False)
                End If
                If String.IsNullOrEmpty(samAccount) Then
                    Throw New Exception(errInfo)
                End If

                ' Names over 16 characters are swapped for the first 15 characters of a new GUID
                ' string, cleaned, so the 4-character prefix still fits. A 16-character name plus
                ' "DRU_" gives 20 characters; an 18-character name gets the GUID form instead.
                If IsDryRun Then
                    If samAccount.Length > 16 Then
                        Dim NewSam As String = Guid.NewGuid.ToString.Substring(0, 15)
                        samAccount = CleanSamAccountName(NewSam, Nothing, False)
                    End If
                    samAccount = "DRU_" & samAccount
                ElseIf IsIntraOrg Then
                    If samAccount.Length > 16 Then
                        Dim NewSam As String = Guid.NewGuid.ToString.Substring(0, 15)
                        samAccount = CleanSamAccountName(NewSam, Nothing, False)
                    End If
                    samAccount = "PHU_" & samAccount
                End If


                ' CreateAccount's MmmException is caught by the outer Catch and wrapped again with
                ' the same message.
                newUser = EllerixADHelper.CreateAccount(containerDE, cn, samAccount, IsDryRun, EllerixADHelper.UserStatus.Enable)

                ' Errors while writing DisplayName or userPrincipalName are swallowed by the empty
                ' Catch, so the account keeps whatever was written and the method still goes on to
                ' return True.
                Try
                    Common.SetProp(newUser, "DisplayName", Common.GetStringProp(sourceDirEntry, "DisplayName", vbCr), True)
                    If IsDryRun OrElse IsIntraOrg Then
                        Common.SetProp(newUser, "userPrincipalName", samAccount & "@exchmigplaceholder.com", True)
                    Else
                        If HelperClass.ObtainAppSetting("DontSetUPNonNewObjects", HelperClass.AppSettingType.LOGICALTYPE, "Control", False, "") = False Then
                            Dim upn As String = String.Empty
                            Dim defaultPrefix As String = samAccount
                            upn = Common.GetStringProp(sourceDirEntry, "userPrincipalName", vbCr)
                            If Not String.IsNullOrEmpty(upn) Then
                                If upn.Contains("@") Then
                                    Try
                                        defaultPrefix = upn.Split("@"c)(0).Trim()
                                    Catch ex As Exception
                                        defaultPrefix = samAccount
                                    End Try

                                End If
                            End If
                            Common.SetProp(newUser, "userPrincipalName", defaultPrefix & "@" & TargetCredentials.DomainController.DcInfo.DCMemberofDomain, True)
                        End If

                    End If

                Catch
                End Try
            Catch ex As Exception
                Throw New MmmException(ex.Message.ToString, ex)
            End Try


            ' RefreshCache reloads the values committed earlier, so Clear and the new value
            ' replace what is actually on the server. Only dry-run copies also record the machine
            ' name in adminDescription.
            Try
                If IsDryRun Then
                    newUser.RefreshCache()
                    newUser.Properties("description").Clear()
                    newUser.Properties("description").Value = "This object was created as part of a Dry Run operation and is not intended for production"
                    newUser.Properties("adminDescription").Clear()
                    newUser.Properties("adminDescription").Value = My.Computer.Name
                    newUser.CommitChanges()

                ElseIf IsIntraOrg Then
                    newUser.RefreshCache()
                    newUser.Properties("description").Clear()
                    newUser.Properties("description").Value = "This object was created as part of a IntraOrg operation and is not intended for production"
                    newUser.CommitChanges()

                End If

                ' Reached for normal, dry-run and intra-org creation alike once these writes
                ' succeed.
                Return True
            Catch ex As DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = EnumAndConstant.ErrorCode.ServerIsUnwillingToProcessRequest
                Throw New MmmException(MmmException.ServerUnwillingToProcessRequest)
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' When PopulateRegistry is 1 and the stored setting still holds the "XXX" marker, the
        ''' built-in Props_E55DefaultDisplay is written back. The stored string is used only when
        ''' UseDisplayPropsFromRegistry is 1, and "XXX" still maps to the default. Any failure
        ''' returns Nothing rather than throwing.
        ''' </summary>
        Public Shared Function Get55DisplayProps(ByVal isOem As Boolean) As ArrayList
            Dim dirProps As ArrayList = Nothing
            Dim stringValue As String = String.Empty
            Try
                If HelperClass.ObtainAppSetting(RegSetting_PopulateRegistry, HelperClass.AppSettingType.NUMERICTYPE, "Control", False, "") = 1 Then
                    If HelperClass.ObtainAppSetting(RegSetting_Default55DisplayProps, HelperClass.AppSettingType.STRINGTYPE, "Control", False, "") = "XXX" Then
                        HelperClass.PersistAppSetting(RegSetting_Default55DisplayProps, Props_E55DefaultDisplay, False, "")
                    End If
                End If

                If HelperClass.ObtainAppSetting(RegSetting_UseDisplayPropsFromRegistry, HelperClass.AppSettingType.STRINGTYPE, "Control", False, "") = 1 Then
                    stringValue = HelperClass.ObtainAppSetting(RegSetting_Default55DisplayProps, HelperClass.AppSettingType.STRINGTYPE, "Control", False, "")
                    If stringValue = "XXX" Then stringValue = Props_E55DefaultDisplay

                Else
                    stringValue = Props_E55DefaultDisplay
                End If

                dirProps = ParseDirProps(stringValue)
            Catch
                dirProps = Nothing
            End Try
            Return dirProps

        End Function

        ''' <summary>
        ''' Same sequence as Get55DisplayProps but with RegSetting_DefaultDisplayProps and
        ''' Props_DefaultDisplay. Both a settings failure and a parse failure give Nothing.
        ''' </summary>
        Public Shared Function GetADDisplayProps(ByVal IsOem As Boolean) As ArrayList
            Dim dirProps As ArrayList = Nothing
            Dim stringValue As String = String.Empty
            Try
                If HelperClass.ObtainAppSetting(RegSetting_PopulateRegistry, HelperClass.AppSettingType.NUMERICTYPE, "Control", False, "") = 1 Then
                    If HelperClass.ObtainAppSetting(RegSetting_DefaultDisplayProps, HelperClass.AppSettingType.STRINGTYPE, "Control", False, "") = "XXX" Then
                        HelperClass.PersistAppSetting(RegSetting_DefaultDisplayProps, Props_DefaultDisplay, False, "")
                    End If

                End If

                If HelperClass.ObtainAppSetting(RegSetting_UseDisplayPropsFromRegistry, HelperClass.AppSettingType.NUMERICTYPE, "Control", False, "") = 1 Then
                    stringValue = HelperClass.ObtainAppSetting(RegSetting_DefaultDisplayProps, HelperClass.AppSettingType.STRINGTYPE, "Control", False, "")
                    If stringValue.Equals("XXX") Then stringValue = Props_DefaultDisplay
                Else
                    stringValue = Props_DefaultDisplay
                End If

                Try
                    dirProps = ParseDirProps(stringValue)
                Catch
                    dirProps = Nothing
                End Try

            Catch
                dirProps = Nothing
            End Try

            Return dirProps

        End Function

        ' V. 2.0
        ' Parses the delimted string that was read from the registry or a configuration file
        ' and returns an array list of DirectoryProp records.

        ' NOTE:  ignores all entries that do not have ':' in them
        Public Shared Function ParseDirProps(ByVal StrValue As String) As ArrayList

            Dim DelimitedStrings() As String
            Dim templist As ArrayList
            Dim sourceValue As DirectoryProperty
            Dim splitChars() As Char = {","c}
            ' Empty pieces are dropped, so "displayName:DisplayName,,mail : mail" yields two
            ' entries. A Nothing argument throws here, and both callers turn that into a Nothing
            ' result.
            DelimitedStrings = StrValue.Split(splitChars, StringSplitOptions.RemoveEmptyEntries)

            If DelimitedStrings Is Nothing Then Return Nothing
            ' An empty or all-comma string returns Nothing, not an empty list, so callers must
            ' check for Nothing.
            If DelimitedStrings.Length = 0 Then Return Nothing

            templist = New ArrayList
            Dim i As Int32

            For i = 0 To DelimitedStrings.Length - 1
                If Not DelimitedStrings(i).Contains(":") Then
                    Continue For
                End If

                Dim tempArr As String()
                Dim arrSplitter As Char() = {":"c}
                sourceValue = New DirectoryProperty
                Try
                    tempArr = DelimitedStrings(i).Split(arrSplitter, StringSplitOptions.RemoveEmptyEntries)
                    ' Entries with a colon that do not split into exactly two parts, such as
                    ' "a:b:c" or ":x", are still added, with SourceProp and TargetProp left at
                    ' their defaults.
                    If tempArr.Length = 2 Then
                        sourceValue.SourceProp = tempArr(0).Trim
                        sourceValue.TargetProp = tempArr(1).Trim
                    End If

                    templist.Add(sourceValue)
                Catch ex As Exception
                End Try

            Next
            Return templist

        End Function

        ''' <summary>
        ''' Binds to the RootDSE of the environment's domain controller on its LDAP port with its
        ''' credentials. Returns the named attribute, or String.Empty when the RootDSE lacks it. A
        ''' failed bind throws ActiveDirectoryOperationException, and the entry is disposed
        ''' whichever way the method leaves.
        ''' </summary>
        Public Shared Function GetNamingContextFromRootDse(ByVal env As ADEnvironment, ByVal contextName As String) As String
            If env Is Nothing Then Return String.Empty
            Dim entry As DirectoryEntry = GetAdObject("LDAP://" & env.DomainController.DomainControllerFQDN & ":" & env.DomainController.LdapPort.ToString & "/RootDse", env.DomainController.Domain, env.DomainController.UserName, env.DomainController.Password, False, False, Nothing)
            If entry Is Nothing Then Throw New System.DirectoryServices.ActiveDirectory.ActiveDirectoryOperationException("Unable to bind to the RootDSE of " & env.DomainController.DomainControllerFQDN & ".")
            Try
                If entry.Properties.Contains(contextName) Then
                    Return entry.Properties(contextName).Value
                Else
                    Return String.Empty
                End If
            Finally
                entry.Dispose()
            End Try
        End Function

        Public Shared Function GetConfigNamingContextDn(ByVal domainCredentials As ADEnvironment) As String
            If domainCredentials Is Nothing Then Return String.Empty
            ' For a forest rooted at DC=example,DC=com this typically returns
            ' "CN=Configuration,DC=example,DC=com".
            Return GetNamingContextFromRootDse(domainCredentials, "configurationNamingContext")
        End Function

        ''' <summary>
        ''' Returns the rangeUpper of the Exchange organization schema object. Nothing converts to 0
        ''' for Integer, so a null controller or any failure along the way returns 0.
        ''' </summary>
        Public Shared Function GetExchangeVersion(ByVal credentials As EllerixDomainController, Optional IsLDAP365 As Boolean = False) As Integer
            If credentials Is Nothing Then Return Nothing

            Dim configurationContexDn As String
            Dim exchangeDN As String
            Dim orgSchemaBaseDN As String
            Dim exchangeOrgSchemaDN As String
            Dim exchangeSchemaObject As DirectoryEntry = Nothing
            Dim exchangeOrgSchema As DirectoryEntry = Nothing
            Dim guid As Object
            Try

                exchangeDN = EnumAndConstant.ExchangeDistinguishedName
                orgSchemaBaseDN = EnumAndConstant.ExchangeSchemaVersion

                exchangeSchemaObject = GetAdObject("LDAP://" & credentials.DomainControllerName & ":" & credentials.LdapPort.ToString & "/RootDse", credentials.Domain, credentials.UserName, credentials.Password, False, False, Nothing)

                configurationContexDn = String.Empty
                exchangeOrgSchemaDN = String.Empty
                ' Both branches name the same object when the configuration context sits under the
                ' root domain. The constant "X,CN=Configuration" plus root "DC=example,DC=com", or
                ' "X" plus configuration context "CN=Configuration,DC=example,DC=com", both give
                ' "X,CN=Configuration,DC=example,DC=com".
                If Not IsLDAP365 Then
                    configurationContexDn = exchangeDN + "," + exchangeSchemaObject.Properties("rootDomainNamingContext").Value
                    exchangeOrgSchemaDN = orgSchemaBaseDN + "," + exchangeSchemaObject.Properties("rootDomainNamingContext").Value
                Else
                    configurationContexDn = exchangeDN.Replace(",CN=Configuration", "") & "," & exchangeSchemaObject.Properties("configurationNamingContext").Value
                    exchangeOrgSchemaDN = orgSchemaBaseDN.Replace(",CN=Configuration", "") + "," + exchangeSchemaObject.Properties("configurationNamingContext").Value
                End If
                ' The RootDSE binding is closed before the variable is reused for the Exchange
                ' object; the Finally disposes whichever entries are still held.
                exchangeSchemaObject.Close()

                exchangeSchemaObject = GetAdObject("LDAP://" & credentials.DomainControllerName & ":" & credentials.LdapPort.ToString & "/" & configurationContexDn, credentials.Domain, credentials.UserName, credentials.Password, False, False, Nothing)
                ' Reading Guid forces the bind, so a missing or unreachable object throws here and
                ' the method returns 0.
                guid = exchangeSchemaObject.Guid

                exchangeOrgSchema = GetAdObject("LDAP://" & credentials.DomainControllerName & ":" & credentials.LdapPort.ToString & "/" & exchangeOrgSchemaDN, credentials.Domain, credentials.UserName, credentials.Password, False, False, Nothing)
                guid = exchangeOrgSchema.Guid

                ' When rangeUpper is absent its Value is Nothing, and CInt turns that into 0.
                Return CInt(exchangeOrgSchema.Properties("rangeUpper").Value)

            Catch exVb As System.Runtime.InteropServices.COMException
                Return Nothing
            Catch ex As Exception
                Return Nothing
            Finally
                If exchangeSchemaObject IsNot Nothing Then exchangeSchemaObject.Dispose()
                If exchangeOrgSchema IsNot Nothing Then exchangeOrgSchema.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Serializable holder for one Exchange organization's identity, version and server and
        ''' database data, filled in by other code.
        ''' </summary>
        <Serializable()> _
        Public Class EXOrgInfo

            Private _LegacyExchangeDn As String
            Private _distinguishedName As String
            Private _Name As String
            Private _OrgGUID As String
            Private _WhenCreated As String
            Private _WhenChanged As String
            Private _exchangeVersionCode As String


            Private _exchangeVersionString As String
            Private _exchangeFunctionalMode As String
            Private _Exchange2010OrHigherServers As List(Of EX2010Server)
            ''' <summary>
            ''' Excluded from serialization, so after binary deserialization this list is Nothing.
            ''' </summary>
            <NonSerialized()>
            Private _Exchange2010OrHigherDatabases As List(Of Ex2010Database)
            Private _ExchangeTargetDatabases As List(Of EXStore)

            Private _Exchange2013CertificateSANs As String()
            Private _exchange2013MailServerNamespace As String


            Public Property ExchangeTargetDatabases() As List(Of EXStore)
                Get
                    Return _ExchangeTargetDatabases
                End Get
                Set(ByVal value As List(Of EXStore))
                    _ExchangeTargetDatabases = value
                End Set
            End Property
            Public Property Exchange2010OrHigher_Databases() As List(Of Ex2010Database)
                Get
                    Return _Exchange2010OrHigherDatabases
                End Get
                Set(ByVal value As List(Of Ex2010Database))
                    _Exchange2010OrHigherDatabases = value
                End Set
            End Property


            ''' <summary>
            ''' The getter creates an empty list when the field is Nothing, so even after the setter
            ''' is given Nothing it never returns Nothing.
            ''' </summary>
            Public Property Exchange2010OrHigherSevers() As List(Of EX2010Server)
                Get
                    If _Exchange2010OrHigherServers Is Nothing Then
                        _Exchange2010OrHigherServers = New List(Of EX2010Server)
                    End If
                    Return _Exchange2010OrHigherServers
                End Get
                Set(ByVal value As List(Of EX2010Server))
                    _Exchange2010OrHigherServers = value
                End Set
            End Property
            Public Property ExchangeVersionCode() As String
                Get
                    Return _exchangeVersionCode
                End Get
                Set(ByVal value As String)
                    _exchangeVersionCode = value
                End Set
            End Property

            Public Property Exchange2013CertificateSANs() As String()
                Get
                    Return _Exchange2013CertificateSANs
                End Get
                Set(ByVal value As String())
                    _Exchange2013CertificateSANs = value
                End Set
            End Property

            Public Property Exchange2013MailServerNamespace() As String
                Get
                    Return _exchange2013MailServerNamespace
                End Get
                Set(ByVal value As String)
                    _exchange2013MailServerNamespace = value
                End Set
            End Property
            Public Property ExchangeVersionString() As String
                Get
                    Return _exchangeVersionString
                End Get
                Set(ByVal value As String)
                    _exchangeVersionString = value
                End Set
            End Property




            Public Property ExchangeFunctionalMode() As String
                Get
                    Return _exchangeFunctionalMode
                End Get
                Set(ByVal value As String)
                    _exchangeFunctionalMode = value
                End Set
            End Property
            Public Property WhenChanged() As String
                Get
                    Return _WhenChanged
                End Get
                Set(ByVal value As String)
                    _WhenChanged = value
                End Set
            End Property


            Public Property WhenCreated() As String
                Get
                    Return _WhenCreated
                End Get
                Set(ByVal value As String)
                    _WhenCreated = value
                End Set
            End Property

            Public Property OrgGUID() As String
                Get
                    Return _OrgGUID
                End Get
                Set(ByVal value As String)
                    _OrgGUID = value
                End Set
            End Property

            Public Property LegacyExchangeDN() As String
                Get
                    Return _LegacyExchangeDn
                End Get
                Set(ByVal value As String)
                    _LegacyExchangeDn = value
                End Set
            End Property
            Public Property DistinguishedName() As String
                Get
                    Return _distinguishedName
                End Get
                Set(ByVal value As String)
                    _distinguishedName = value

                End Set
            End Property


            Public Property Name() As String
                Get
                    Return _Name
                End Get
                Set(ByVal value As String)
                    _Name = value
                End Set
            End Property


            ''' <summary>
            ''' Servers and databases start as Nothing, while the target database list starts empty
            ''' so items can be added without a null check.
            ''' </summary>
            Public Sub New()
                _Exchange2010OrHigherServers = Nothing
                _Exchange2010OrHigherDatabases = Nothing
                _ExchangeTargetDatabases = New List(Of EXStore)
            End Sub
        End Class
        ''' <summary>
        ''' Serializable holder for an admin group's name and DNs, with no logic of its own.
        ''' </summary>
        <Serializable()> _
        Public Class EXAdminGroup
            Private _LegacyExchangeDn As String
            Private _DistinguishedName As String
            Private _Name As String

            Public Property LegacyExchangeDN() As String
                Get
                    Return _LegacyExchangeDn
                End Get
                Set(ByVal value As String)
                    _LegacyExchangeDn = value
                End Set
            End Property
            Public Property DistinguishedName() As String
                Get
                    Return _DistinguishedName
                End Get
                Set(ByVal value As String)
                    _DistinguishedName = value
                End Set
            End Property

            Public Property Name() As String
                Get
                    Return _Name
                End Get
                Set(ByVal value As String)
                    _Name = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Carries only a message; it adds no fields to Exception.
        ''' </summary>
        Public Class ServiceNotRunningException
            Inherits Exception
            Public Sub New(ByVal ExceptionMessage As String)
                MyBase.New(ExceptionMessage)
            End Sub

        End Class
        Partial Public Class ServiceWatcher
            Implements IDisposable

            Private _SvcMgr As ServiceController
            Private _RunningThreads As List(Of Thread)

            Public Event ServiceStatusChanged As ServiceStatusChangedEventHandler


            Public ReadOnly Property MonitoringForStops() As Boolean
                Get
                    Return _MonitoringForStops
                End Get
            End Property

            Public ReadOnly Property MonitoringForReStarts() As Boolean
                Get
                    Return _MonitoringForReStarts
                End Get
            End Property

            Public ReadOnly Property ServiceHost() As String
                Get
                    ' A host of "." is shown as "Localhost"; any other name is returned as stored.
                    Return CType(IIf(_HostName = ".", "Localhost", _HostName), String)
                End Get
            End Property


#Region "IDisposable Support"
#End Region

        End Class
    End Class


End Class
