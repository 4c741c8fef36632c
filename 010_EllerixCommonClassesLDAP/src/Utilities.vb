' Reads Exchange and Active Directory configuration through System.DirectoryServices and turns it
' into what a migration client needs: Outlook Anywhere host names with one authentication mode
' shared by all client access servers, MAPI/HTTP host counts, accepted domains, AD sites and
' per-database system mailbox details. A second line of work finds or creates an Ellerix
' placeholder mailbox user, then fetches its Autodiscover XML and rewrites that XML so it points
' at that user. Most lookups first move the given DirectoryEntry to the configuration partition or
' the Exchange services container through Common, then search beneath it. A failure is thrown with
' a descriptive message, returned as an empty value or False, or appended to
' UnhandledExceptions.txt beside the executable. Shared state includes a process-wide cache of
' system mailbox details keyed by database distinguished name.
Imports Microsoft.VisualBasic.ControlChars
Imports System.IO
Imports Microsoft.Win32
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.Runtime.InteropServices

''' <summary>
''' Every method is Shared, so members are called on the type itself. The nested classes carry
''' results, and the nested enums hold the raw numbers that the methods compare against or write.
''' </summary>
Public Class Utilities

#Region " Public Shared ReadOnly  properties  "
    ''' <summary>
    ''' {0} is filled with the samAccountName by String.Format. The "already exist" wording is
    ''' matched by the Catch filter in CreateEllerixSystemMailbox, so these three messages must keep
    ''' it.
    ''' </summary>
    Public Shared ReadOnly UserAlreadyExistInTarget As Object = "'" & "{0}" & "' already exist in the target directory." & Environment.NewLine
    ''' <summary>
    ''' CreateAccount chooses this text when the samAccountName starts with "DRU_".
    ''' </summary>
    Public Shared ReadOnly UserAlreadyExistInTargetDryRun As Object = "Dry Run user " & "'" & "{0}" & "' already exist in the target directory. Please remove the target Dry Run object prior to creating a new one." & Environment.NewLine
    ''' <summary>
    ''' CreateAccount chooses this text when the samAccountName starts with "PHU_". Any other name
    ''' gets UserAlreadyExistInTarget.
    ''' </summary>
    Public Shared ReadOnly UserAlreadyExistInTargetItraOrg As Object = "ItraOrg PlaceHolder user " & "'" & "{0}" & "' already exist in the target directory. Please remove the target placeholder object prior to creating a new one. Note: This should only be done if you understand the impact!" & Environment.NewLine
    ''' <summary>
    ''' This text replaces the directory's ServerIsUnwillingToProcessRequest error from either
    ''' commit in CreateAccount. It has no {0} placeholder, so it is thrown as is without
    ''' String.Format.
    ''' </summary>
    Public Shared ReadOnly ServerUnwillingToProcessRequest As Object = "Application is unable to create the user at specified container due to some security restrictions" & Environment.NewLine & "Please select any other container and try again"

    ''' <summary>
    ''' {0} takes the Exchange version number, so 2016 gives "Ellerix2016SystemMailbox[...]". The
    ''' lookup in CreateEllerixSystemMailbox searches for "Ellerix&lt;version&gt;SystemMailbox*", so
    ''' the text before the brackets must keep that shape.
    ''' </summary>
    Public Shared EllerixSystemMailboxNameTemplate As Object = "Ellerix" & "{0}" & "SystemMailbox[50726961-736f-6674-5379-7374656d4d42]"
#End Region
    ''' <summary>
    ''' Walks from the server through cn=Protocols and cn=HTTP to the first
    ''' msExchRpcHttpVirtualDirectory child, then reads its external host name and internal
    ''' authentication flags into the ByRef arguments. When a container or the vdir is missing, or
    ''' reading throws, the method logs to UnhandledExceptions.txt and reaches End Function without
    ''' a Return, so the caller gets False.
    ''' </summary>
    Public Shared Function GetExchangeExternalHostName(CAS As DirectoryEntry, ByRef ExternalHostname As String, ByRef AuthMode As OutlookAnywhereSettings.IISAuthenticationMode) As Boolean
        ' Anything other than an Exchange server object is rejected first, because the
        ' Protocols/HTTP path is looked up beneath the given object.
        If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
            Throw New InvalidCastException("The DirectoryEntry passed in is not an Exchange Server object.")
        End If
        Using CAS_Protocols As DirectoryEntry = CAS.Children.Find("cn=Protocols")
            If CAS_Protocols IsNot Nothing Then
                Using CAS_Protocols_HTTP As DirectoryEntry = CAS_Protocols.Children.Find("cn=HTTP")
                    If CAS_Protocols_HTTP IsNot Nothing Then
                        Dim vDirs As DirectoryEntry = Nothing
                        ' SchemaFilter limits the enumeration to RPC-over-HTTP virtual
                        ' directories. The loop exits at once, so when there are several vdirs,
                        ' the first one the directory returns is used.
                        CAS_Protocols_HTTP.Children.SchemaFilter.Add("msExchRpcHttpVirtualDirectory")
                        For Each vDirs In CAS_Protocols_HTTP.Children
                            Exit For
                        Next
                        If vDirs IsNot Nothing Then
                            Try
                                ' Multiple values would be joined with vbCr. A value that is not
                                ' an absolute URI makes the Uri constructor throw, and that lands
                                ' in the Catch below.
                                Dim extHostName As String = Common.GetStringProp(vDirs, "msExchExternalHostName", vbCr)
                                If Not String.IsNullOrEmpty(extHostName) Then
                                    ' DnsSafeHost keeps only the host part of the stored absolute
                                    ' URI, dropping the scheme and path.
                                    ExternalHostname = (New System.Uri(extHostName)).DnsSafeHost
                                    AuthMode = Common.GetInt32Prop(vDirs, "msExchInternalAuthenticationMethods", OutlookAnywhereSettings.IISAuthenticationMode.Ntlm)
                                    Return True
                                Else
                                    ' An empty external name still counts as success. The caller
                                    ' counts such servers through HostNullCount, and the empty
                                    ' string becomes one of its dictionary keys.
                                    ExternalHostname = String.Empty
                                    AuthMode = OutlookAnywhereSettings.IISAuthenticationMode.Unknown
                                    Return True
                                End If
                            Catch ex As Exception
                                File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: HelperClass.GetExchange2013InternalHostName" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
                            End Try
                        Else
                            File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: HelperClass.GetExchange2013InternalHostName" & vbCrLf & vbTab & "Unable to find the msExchRpcHttpVirtualDirectory object in the Server's protocols/HTTP container." & vbCrLf & vbCrLf)
                        End If
                        File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: HelperClass.GetExchange2013InternalHostName" & vbCrLf & vbTab & "Unable to find the HTTP object in the Server's protocols container." & vbCrLf & vbCrLf)
                    End If
                End Using
                File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: HelperClass.GetExchange2013InternalHostName" & vbCrLf & vbTab & "Unable to find the Protocols object in the Server's container." & vbCrLf & vbCrLf)
            End If
        End Using
    End Function

    ''' <summary>
    ''' Counts how many MAPI virtual directories in each Exchange organization report each external
    ''' host name. Keys compare case-insensitively. For example, three vdirs reporting A, a and B
    ''' give {A: 2, B: 1}. An empty value also becomes a key of its own.
    ''' </summary>
    Public Shared Function GetMapiHttpUrlsExternal(config As DirectoryEntry) As Dictionary(Of String, Integer)
        Dim cfgContainer As DirectoryEntry

        'if config is not a config container, check for the config container to make sure we test within
        'it in case we're given a config for non-prod domains
        If Text.RegularExpressions.Regex.IsMatch(config.Path, "/cn=Microsoft Exchange,cn=Services", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            cfgContainer = config
        Else
            cfgContainer = Common.GetConfigContainer(config, "cn=Microsoft Exchange,cn=Services")
        End If

        Dim dicExternalUrls As New Dictionary(Of String, Integer)(System.StringComparer.OrdinalIgnoreCase)
        ' Only children of class msExchOrganizationContainer are searched, and each one gets its
        ' own subtree search for MAPI virtual directories.
        For Each orgCont As DirectoryEntry In cfgContainer.Children
            If orgCont.SchemaClassName = "msExchOrganizationContainer" Then
                Using searcher As DirectorySearcher = Common.CreateDirectorySearcher(True, orgCont, SearchScope.Subtree, "(objectClass=msExchMapiVirtualDirectory)", {"msExchExternalHostName"})
                    Using SRs As SearchResultCollection = searcher.FindAll
                        For Each sr As SearchResult In SRs
                            ' The property is read again for each dictionary access. A
                            ' multi-valued host attribute would come back joined with vbCr and
                            ' count as one key.
                            If dicExternalUrls.ContainsKey(Common.GetSRStringProp(sr, "msExchExternalHostName", vbCr, False)) Then
                                dicExternalUrls(Common.GetSRStringProp(sr, "msExchExternalHostName", vbCr, False)) += 1
                            Else
                                dicExternalUrls(Common.GetSRStringProp(sr, "msExchExternalHostName", vbCr, False)) = 1
                            End If
                        Next
                    End Using
                End Using
            End If
        Next

        Return dicExternalUrls
    End Function

    ''' <summary>
    ''' Counts hosts the same way as GetMapiHttpUrlsExternal, but over msExchInternalHostName. The
    ''' two methods must change together if the counting rule changes.
    ''' </summary>
    Public Shared Function GetMapiHttpUrlsInternal(config As DirectoryEntry) As Dictionary(Of String, Integer)
        Dim cfgContainer As DirectoryEntry

        'if config is not a config container, check for the config container to make sure we test within
        'it in case we're given a config for non-prod domains
        If Text.RegularExpressions.Regex.IsMatch(config.Path, "/cn=Microsoft Exchange,cn=Services", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            cfgContainer = config
        Else
            cfgContainer = Common.GetConfigContainer(config, "cn=Microsoft Exchange,cn=Services")
        End If

        Dim dicInternalUrls As New Dictionary(Of String, Integer)(System.StringComparer.OrdinalIgnoreCase)
        For Each orgCont As DirectoryEntry In cfgContainer.Children
            If orgCont.SchemaClassName = "msExchOrganizationContainer" Then
                Using searcher As DirectorySearcher = Common.CreateDirectorySearcher(True,
                        orgCont, SearchScope.Subtree, "(objectClass=msExchMapiVirtualDirectory)",
                        {"msExchInternalHostName"})
                    Using SRs As SearchResultCollection = searcher.FindAll
                        For Each sr As SearchResult In SRs
                            If dicInternalUrls.ContainsKey(Common.GetSRStringProp(sr, "msExchInternalHostName", vbCr, False)) Then
                                dicInternalUrls(Common.GetSRStringProp(sr, "msExchInternalHostName", vbCr, False)) += 1
                            Else
                                dicInternalUrls(Common.GetSRStringProp(sr, "msExchInternalHostName", vbCr, False)) = 1
                            End If
                        Next
                    End Using
                End Using
            End If
        Next

        Return dicInternalUrls
    End Function

    ''' <summary>
    ''' Returns True as soon as any organization container has a non-zero msExchOrganizationFlags2.
    ''' Masking with -1 keeps every bit, so the test is simply value &lt;&gt; 0. For example, flags
    ''' 0 in every organization give False, while flags 8 in one organization give True.
    ''' </summary>
    Public Shared Function ExchangeSupportsMapiHttp(config As DirectoryEntry) As Boolean
        Dim cfgContainer As DirectoryEntry

        'if config is not a config container, check for the config container to make sure we test within
        'it in case we're given a config for non-prod domains
        If Text.RegularExpressions.Regex.IsMatch(config.Path, "/cn=Microsoft Exchange,cn=Services", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            cfgContainer = config
        Else
            cfgContainer = Common.GetConfigContainer(config, "cn=Microsoft Exchange,cn=Services")
        End If

        Dim colMapiHttpDBNamesInternal As New HashSet(Of String)(System.StringComparer.OrdinalIgnoreCase)
        For Each orgCont As DirectoryEntry In cfgContainer.Children
            If orgCont.SchemaClassName = "msExchOrganizationContainer" Then
                Dim orgFlags2 As Integer = Common.GetInt32Prop(orgCont, "msExchOrganizationFlags2")
                If (orgFlags2 And -1) <> 0 Then
                    Return True
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Walks the same path as GetExchangeExternalHostName but reads msExchInternalHostName. There
    ''' is no branch for an empty value: an empty or non-URI value makes the Uri constructor throw,
    ''' the exception is logged, and the function ends returning False.
    ''' </summary>
    Public Shared Function GetExchange2013InternalHostName(CAS As DirectoryEntry, ByRef InternalHostname As String, ByRef AuthMode As OutlookAnywhereSettings.IISAuthenticationMode) As Boolean
        If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
            Throw New InvalidCastException("The DirectoryEntry passed in is not an Exchange Server object.")
        End If
        Using CAS_Protocols As DirectoryEntry = CAS.Children.Find("cn=Protocols")
            If CAS_Protocols IsNot Nothing Then
                Using CAS_Protocols_HTTP As DirectoryEntry = CAS_Protocols.Children.Find("cn=HTTP")
                    If CAS_Protocols_HTTP IsNot Nothing Then
                        Dim vDirs As DirectoryEntry = Nothing
                        CAS_Protocols_HTTP.Children.SchemaFilter.Add("msExchRpcHttpVirtualDirectory")
                        For Each vDirs In CAS_Protocols_HTTP.Children
                            Exit For
                        Next
                        If vDirs IsNot Nothing Then
                            Try
                                InternalHostname = (New System.Uri(Common.GetStringProp(vDirs, "msExchInternalHostName", vbCr))).DnsSafeHost
                                AuthMode = Common.GetInt32Prop(vDirs, "msExchInternalAuthenticationMethods", OutlookAnywhereSettings.IISAuthenticationMode.Ntlm)
                                Return True
                            Catch ex As Exception
                                File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: HelperClass.GetExchange2013InternalHostName" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
                            End Try
                        Else
                            File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: HelperClass.GetExchange2013InternalHostName" & vbCrLf & vbTab & "Unable to find the msExchRpcHttpVirtualDirectory object in the Server's protocols/HTTP container." & vbCrLf & vbCrLf)
                        End If
                        File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: HelperClass.GetExchange2013InternalHostName" & vbCrLf & vbTab & "Unable to find the HTTP object in the Server's protocols container." & vbCrLf & vbCrLf)
                    End If
                End Using
                File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: HelperClass.GetExchange2013InternalHostName" & vbCrLf & vbTab & "Unable to find the Protocols object in the Server's container." & vbCrLf & vbCrLf)
            End If
        End Using
    End Function

    ''' <summary>
    ''' Collects the external Outlook Anywhere host name and authentication flags from every client
    ''' access server of the requested Exchange version. It requires exactly one distinct host name,
    ''' then picks the strongest authentication mode that every responding server has enabled. The
    ''' result carries that mode's name, the host, and the certificate principal name of the EXPR
    ''' provider. An ExchangeVersion outside the three cases leaves the server array empty, which
    ''' ends in KeyNotFoundException.
    ''' </summary>
    Public Shared Function GetExchangeExternalOutlookAnywhereSettings(config As DirectoryEntry, ExchangeVersion As ModernExchangeVersions) As OutlookAnywhereSettings
        ' Moves to the configuration partition root, since both the server lookups and
        ' GetOutlookProviderMSSTD search beneath it.
        If Not config.SchemaClassName.Equals("configuration", StringComparison.OrdinalIgnoreCase) Then
            config = Common.GetConfigContainer(config, "")
        End If
        ' Used as a case-insensitive set; the Byte value is never read. Empty names are keys too,
        ' which is how a server without an external name still takes part in the uniqueness check.
        Dim dicExternalHosts As New Dictionary(Of String, Byte)(System.StringComparer.OrdinalIgnoreCase)
        Dim HostNullCount As Integer = 0
        Dim IISAuthModes As New List(Of OutlookAnywhereSettings.IISAuthenticationMode)
        Dim camArray As DirectoryEntry()
        camArray = New DirectoryEntry() {}
        Select Case ExchangeVersion
            Case ModernExchangeVersions.Ex2013
                camArray = Common.Get2013CASServersForSite(config, "*")
            Case ModernExchangeVersions.Ex2016
                camArray = Common.Get2016CASServersForSite(config, "*")
            Case ModernExchangeVersions.Ex2019
                camArray = Common.Get2019CASServersForSite(config, "*")
        End Select

        For Each clientAccessMachine As DirectoryEntry In camArray
            ' Using disposes each server entry once its values have been read.
            Using clientAccessMachine
                Dim txtResult As String = ""
                Dim AuthSetting As OutlookAnywhereSettings.IISAuthenticationMode = OutlookAnywhereSettings.IISAuthenticationMode.Unknown
                ' A server whose lookup returns False is left out of both the host set and the
                ' authentication comparison.
                If GetExchangeExternalHostName(clientAccessMachine, txtResult, AuthSetting) Then
                    dicExternalHosts(txtResult) = 0
                    If String.IsNullOrEmpty(txtResult) Then
                        HostNullCount += 1
                    End If
                    IISAuthModes.Add(AuthSetting)
                End If
            End Using
        Next

        If dicExternalHosts.Count = 0 Then
            Throw New KeyNotFoundException("Could not find ANY CASs with an Outlook Anywhere External Host Name configured.")
        End If

        ' Two distinct names, even one empty and one set, throw MultipleNamesException. It carries
        ' the names and the number of servers that returned none.
        If dicExternalHosts.Count > 1 Then 'multiple hosts; verify uniqueness
            Throw New OutlookAnywhereSettings.MultipleNamesException(New List(Of String)(dicExternalHosts.Keys).ToArray, HostNullCount)
        ElseIf dicExternalHosts.Count = HostNullCount Then 'the host is null on all of the CASs
            Throw New MissingFieldException("External Host Name values on all CASs are null.  If clients are expected to connect from outside of the environment, the InternalHostname value must also be resolvable in the Public DNS.")
        End If

        'check security now; find strongest security, then we can break immediately if we find a pass
        Dim proxyAuthMode As OutlookAnywhereSettings.IISAuthenticationMode 'this will be the final auth mode (all servers have it) and most secure
        ' Candidates are tried strongest first. A candidate wins only if every server's flag set
        ' contains all of its bits. Example with one server at Ntlm|Basic (3) and one at
        ' Negotiate|Ntlm (&H2002): Negotiate fails because 3 And &H2000 = 0. Ntlm passes on both,
        ' since 3 And 2 = 2 and &H2002 And 2 = 2, so Ntlm is chosen.
        For Each aMode As OutlookAnywhereSettings.IISAuthenticationMode In {OutlookAnywhereSettings.IISAuthenticationMode.Negotiate,
                                                                             OutlookAnywhereSettings.IISAuthenticationMode.Ntlm,
                                                                             OutlookAnywhereSettings.IISAuthenticationMode.Basic}
            ' Stays True only while every collected server's flags include all bits of the current
            ' candidate aMode.
            Dim hasBasic As Boolean = True
            For Each tMode As OutlookAnywhereSettings.IISAuthenticationMode In IISAuthModes
                If (tMode And aMode) <> aMode Then
                    hasBasic = False
                    Exit For
                End If
            Next
            If hasBasic Then
                proxyAuthMode = aMode
                Exit For
            End If
        Next

        ' proxyAuthMode keeps its default of 0 (Unknown) when no candidate passed on every server.
        If proxyAuthMode = 0 Then
            Throw New InvalidOperationException("Unable to find a common Outlook Anywhere Authentication type across all CASs.")
        End If

        Dim OAsettings As New OutlookAnywhereSettings
        With OAsettings
            .AuthenticationType = proxyAuthMode.ToString
            ' At this point exactly one key remains, so index 0 is that host.
            .ProxyServer = (New List(Of String)(dicExternalHosts.Keys))(0)
            ' The external path asks for the EXPR provider record, while the internal method asks
            ' for EXCH.
            .PrincipalName = Utilities.GetOutlookProviderMSSTD(OutlookProviders.EXPR, config)
        End With

        Return OAsettings
    End Function

    ''' <summary>
    ''' Mirrors the external method but uses each server's internal host name. It also builds its
    ''' candidate list from the enum itself, and it reads the principal name from the EXCH provider.
    ''' </summary>
    Public Shared Function GetExchangeInternalOutlookAnywhereSettings(config As DirectoryEntry, ExchangeVersion As ModernExchangeVersions) As OutlookAnywhereSettings
        If Not config.SchemaClassName.Equals("configuration", StringComparison.OrdinalIgnoreCase) Then
            config = Common.GetConfigContainer(config, "")
        End If
        Dim dicIntWeb As New Dictionary(Of String, Byte)(System.StringComparer.OrdinalIgnoreCase)
        Dim IISAuthModes As New List(Of OutlookAnywhereSettings.IISAuthenticationMode)
        Dim HostNullCount As Integer = 0
        Dim camArray As DirectoryEntry()
        camArray = New DirectoryEntry() {}
        Select Case ExchangeVersion
            Case ModernExchangeVersions.Ex2013
                camArray = Common.Get2013CASServersForSite(config, "*")
            Case ModernExchangeVersions.Ex2016
                camArray = Common.Get2016CASServersForSite(config, "*")
            Case ModernExchangeVersions.Ex2019
                camArray = Common.Get2019CASServersForSite(config, "*")
        End Select

        For Each clientAccessMachine As DirectoryEntry In camArray
            Using clientAccessMachine
                Dim AuthSetting As OutlookAnywhereSettings.IISAuthenticationMode = OutlookAnywhereSettings.IISAuthenticationMode.Unknown
                Dim txtResult As String = ""
                If GetExchange2013InternalHostName(clientAccessMachine, txtResult, AuthSetting) Then
                    If String.IsNullOrEmpty(txtResult) Then
                        HostNullCount += 1
                    End If
                    ' Repeated names overwrite the same key, so the dictionary ends up holding the
                    ' distinct names only.
                    dicIntWeb(txtResult) = 0
                    IISAuthModes.Add(AuthSetting)
                End If
            End Using
        Next

        If dicIntWeb.Count = 0 Then
            Throw New KeyNotFoundException("Could not find ANY CASs with an Outlook Anywhere Internal Host Name configured.")
        End If

        'if we have multiple configured internal host names, then make sure they're the same, or throw and error to handle it externally
        If dicIntWeb.Count > 1 Then 'multiple hosts; verify uniqueness
            Throw New OutlookAnywhereSettings.MultipleNamesException(New List(Of String)(dicIntWeb.Keys).ToArray, HostNullCount)
        ElseIf dicIntWeb.Count = HostNullCount Then 'all internal hostnames on the CASs are null; error
            Throw New MissingFieldException("All CAS role servers have a null value configured for 'InternalHostname'.")
        End If


        'check security now; find strongest security, then we can break immediately if we find a pass
        Dim proxyAuthMode As OutlookAnywhereSettings.IISAuthenticationMode 'this will be the final auth mode (all servers have it) and most secure
        'we check the authentication modes from the strongest to the weakest
        Dim auths As OutlookAnywhereSettings.IISAuthenticationMode() = CType([Enum].GetValues(GetType(OutlookAnywhereSettings.IISAuthenticationMode)), OutlookAnywhereSettings.IISAuthenticationMode())
        ' Sorting Enum.GetValues and then reversing it gives Negotiate (&H2000), Ntlm (2), Basic
        ' (1), Unknown (0). Unknown comes last and (t And 0) = 0 always passes. So when no real
        ' mode is shared, proxyAuthMode ends up 0 and the check below throws. A new enum member
        ' would join this list according to its numeric value.
        Array.Sort(Of OutlookAnywhereSettings.IISAuthenticationMode)(auths)
        Array.Reverse(auths)
        For Each aMode As OutlookAnywhereSettings.IISAuthenticationMode In auths
            Dim hasBasic As Boolean = True
            For Each tMode As OutlookAnywhereSettings.IISAuthenticationMode In IISAuthModes
                If (tMode And aMode) <> aMode Then
                    hasBasic = False
                    Exit For
                End If
            Next
            If hasBasic Then
                proxyAuthMode = aMode
                Exit For
            End If
        Next
        If proxyAuthMode = 0 Then
            Throw New InvalidOperationException("Unable to find a common Outlook Anywhere Authentication type across all 2013 CASs.")
        End If

        Dim OAsettings As New OutlookAnywhereSettings
        With OAsettings
            .AuthenticationType = proxyAuthMode.ToString
            .ProxyServer = (New List(Of String)(dicIntWeb.Keys))(0)
            .PrincipalName = Utilities.GetOutlookProviderMSSTD(OutlookProviders.EXCH, config)
        End With

        Return OAsettings
    End Function


    ''' <summary>
    ''' Finds the msExchAutoDiscoverConfig object whose cn is the provider's enum name, and returns
    ''' its certificate principal name. It returns an empty string when no such object exists.
    ''' </summary>
    Public Shared Function GetOutlookProviderMSSTD(ProviderName As OutlookProviders, config As DirectoryEntry) As String
        If Not config.SchemaClassName.Equals("configuration", StringComparison.OrdinalIgnoreCase) Then
            config = Common.GetConfigContainer(config, "")
        End If
        Using searcher As DirectorySearcher = Common.CreateDirectorySearcher(True, config, SearchScope.Subtree, "(&(cn=" & ProviderName.ToString & ")(objectcategory=msExchAutoDiscoverConfig))", {"msExchAutoDiscoverCertPrincipalName"})
            Dim sr As SearchResult = searcher.FindOne
            If sr IsNot Nothing Then
                Return Common.GetSRStringProp(sr, "msExchAutoDiscoverCertPrincipalName", vbCr, False)
            End If
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' The member names are used verbatim as cn values by GetOutlookProviderMSSTD, so renaming a
    ''' member changes the query.
    ''' </summary>
    Public Enum OutlookProviders
        EXCH
        EXPR
        WEB
    End Enum

    ''' <summary>
    ''' Lists every accepted domain name in the organization, with bit 4 of
    ''' msExchAcceptedDomainFlags carried in letter case. For example, flags 5 give (5 And 4) = 4,
    ''' so the name is upper-cased, while flags 1 give lower case. Callers that compare
    ''' case-insensitively lose that distinction. With no accepted domain objects the array is
    ''' empty.
    ''' </summary>
    Public Shared Function AcceptedDomains(dirObj As DirectoryEntry) As String()
        ' The configuration partition entry and the search results are disposed on return, so the
        ' array holds plain strings only.
        Using ConfigPartition As DirectoryEntry = Common.GetConfigContainer(dirObj, "")
            Using searcher As DirectorySearcher = Common.CreateDirectorySearcher(True, ConfigPartition, SearchScope.Subtree, "(&(objectCategory=msExchAcceptedDomain))", {"msExchAcceptedDomainName", "msExchAcceptedDomainFlags"})
                Using AccDoms As SearchResultCollection = searcher.FindAll
                    Dim domains As New List(Of String)
                    For Each SR As SearchResult In AccDoms
                        'Check to see if it is an authoritative mail domain. If it is convert to upper case, otherwise to lower case.
                        Dim domFlag As Integer = Common.GetSRInt32Prop(SR, "msExchAcceptedDomainFlags", True)
                        Dim domName As String = Common.GetSRStringProp(SR, "msExchAcceptedDomainName", vbCr, False)
                        If (domFlag And 4) = 4 Then
                            domains.Add(domName.ToUpper)
                        Else
                            domains.Add(domName.ToLower)
                        End If
                    Next
                    Return domains.ToArray
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Resolves the host through DNS and returns the site of the first address for which the IP
    ''' overload finds one, or an empty string when none does. A DNS failure throws out of this
    ''' method, since GetHostAddresses sits outside any Try.
    ''' </summary>
    Public Shared Function GetADSite(DCFQDN As String, hostName As String) As String
        For Each hostIP As IPAddress In System.Net.Dns.GetHostAddresses(hostName)
            ' The IP overload returns Nothing on error. IsNullOrEmpty treats that the same as
            ' finding no site, so the next address is tried.
            Dim Site As String = GetADSite(DCFQDN, hostIP)
            If (Not String.IsNullOrEmpty(Site)) Then
                Return Site
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Converts the address text into a SockAddr with WSAStringToAddress and copies it into
    ''' unmanaged memory. It then asks DsAddressToSiteNames on the given DC for the site of that one
    ''' address. The returned buffer is an array of string pointers; the first pointer is marshalled
    ''' to a string, and the buffer is released with NetApiBufferFree. Any exception yields Nothing,
    ''' and if WSAStartup fails the method returns an empty string.
    ''' </summary>
    Public Shared Function GetADSite(DCFQDN As String, IP As IPAddress) As String
        Dim sa As New SockAddr
        Dim sockAddrArray(0) As SOCKET_ADDRESS
        Dim myData As New WSADATA()
        Dim ptr As New IntPtr()
        Dim sitePtr As IntPtr
        Dim siteName As String = ""
        Try
            ' Determine whether the WinSock DLL supports V2.0.
            If WSAStartup(&H201, myData) = 0 Then
                ' The family is fixed to InterNetwork, and SockAddr has the 16-byte IPv4 layout (2
                ' + 2 + 4 + 8), so the text is parsed as an IPv4 address. WinSock is shut down
                ' right after, because only the conversion needs it.
                WSAStringToAddress(IP.ToString, Sockets.AddressFamily.InterNetwork, Nothing, sa, System.Runtime.InteropServices.Marshal.SizeOf(sa))
                WSACleanup()

                ' sitePtr holds the unmanaged copy of sa. Once it is set, the Finally block frees
                ' it on every path, including when an exception was thrown.
                sitePtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Runtime.InteropServices.Marshal.SizeOf(sa))
                System.Runtime.InteropServices.Marshal.StructureToPtr(sa, sitePtr, True)
                sockAddrArray(0).lpSockaddr = sitePtr
                sockAddrArray(0).iSockaddrLength = System.Runtime.InteropServices.Marshal.SizeOf(sa)

                ' An EntryCount of 1 matches the single element of sockAddrArray, and ptr receives
                ' the buffer allocated by the call.
                DsAddressToSiteNames(DCFQDN, 1, sockAddrArray, ptr)

                ' ReadIntPtr at offset 0 takes the first entry of the returned array of site
                ' names. PtrToStringAuto follows the Auto character set of the
                ' DsAddressToSiteNames declaration.
                siteName = System.Runtime.InteropServices.Marshal.PtrToStringAuto(System.Runtime.InteropServices.Marshal.ReadIntPtr(ptr, 0))

                NetApiBufferFree(ptr)
            End If
            Return siteName
        Catch ex As Exception
            Return Nothing
        Finally
            If sitePtr <> IntPtr.Zero Then
                System.Runtime.InteropServices.Marshal.FreeHGlobal(sitePtr)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Managed mirror of the Win32 SOCKET_ADDRESS, holding a pointer to a socket address and its
    ''' length in bytes. GetADSite fills both fields from the unmanaged copy of SockAddr.
    ''' </summary>
    Private Structure SOCKET_ADDRESS
        Public lpSockaddr As IntPtr
        Public iSockaddrLength As Integer
    End Structure

    ' WSADesctiption var - need to declare a fix length for Structures
    Private Const WSADESCRIPTION_LEN As Integer = 256
    ' WinSock Data Input Object - holds return value from WSASTartup
    <StructLayout(LayoutKind.Sequential)> Private Structure WSADATA
        ' Winsock version in use
        Public wVersion As Short
        ' Highest version available
        Public wHighVersion As Short
        ' Text desc of the WinSock dll
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=WSADESCRIPTION_LEN + 1)> Public szDescription As String
        ' Status or config info from WinSock system
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=WSADESCRIPTION_LEN + 1)> Public szSystemStatus As String
        Public iMaxSockets As Integer
        ' Maximum datagram size "2 to the power of 16" 
        Public iMaxUdpDg As Integer
        Public lpVenderInfo As IntPtr
    End Structure


    ''' <summary>
    ''' Holds 16 bytes in sequence: family, port, four IPv4 address bytes and eight bytes of
    ''' padding. The SizeConst values fix the marshalled array lengths, so Marshal.SizeOf reports
    ''' 16.
    ''' </summary>
    Private Structure SockAddr
        Public Family As Short
        Public Port As Short
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public Addr As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Public Zero As Byte()
    End Structure

    'WSAStartup starts WinSock up so other SocketAPIs work.
    <DllImport("wsock32")>
    Private Shared Function WSAStartup(ByVal wVersionRequired As Integer, ByRef lpWSADATA As WSADATA) As Integer
    End Function

    'WSACleanup shuts WinSock down so no more SocketAPIs work.
    <DllImport("wsock32")>
    Private Shared Function WSACleanup() As Integer
    End Function

    ''' <summary>
    ''' With CharSet Ansi and no ExactSpelling, the runtime binds to the A-suffixed export of
    ''' ws2_32. ByRef lets the function fill the SockAddr and its size in place.
    ''' </summary>
    <DllImport("ws2_32.dll", CharSet:=CharSet.Ansi, SetLastError:=True)>
    Private Shared Function WSAStringToAddress(addressString As String, addressfamily As Sockets.AddressFamily, lpProtocolInfo As IntPtr, ByRef socketAddress As SockAddr, ByRef socketAddressSize As Integer) As Integer
    End Function
    <DllImport("ws2_32.dll", ExactSpelling:=True)>
    Private Shared Function WSAGetLastError() As Integer
    End Function

    ' Added declaration for DsAddressToSiteNames. The function maps a 
    ' socket address to its site name. 
    <DllImport("netapi32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function DsAddressToSiteNames(ComputerName As String, EntryCount As Integer, SocketAddresses As SOCKET_ADDRESS(), ByRef SiteNames As IntPtr) As Integer
    End Function

    'Frees the allocated memory.
    <DllImport("netapi32.dll")>
    Private Shared Function NetApiBufferFree(ByVal Buffer As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Returns the gatewayProxy values of the recipient policy whose msExchPolicyOrder is
    ''' 2147483647 (Int32.MaxValue). The vbCr-joined multi-value string is split back into an array.
    ''' Only the first matching policy is read, and an empty array comes back when none exists.
    ''' </summary>
    Public Shared Function DefaultAddressPolicyNamespaces(dirObjInConfigContainer As DirectoryEntry) As String()
        Using ConfigPartition As DirectoryEntry = Common.GetConfigContainer(dirObjInConfigContainer, "")
            Using searcher As DirectorySearcher = Common.CreateDirectorySearcher(True, ConfigPartition, SearchScope.Subtree, "(&(objectCategory=msExchRecipientPolicy)(gatewayProxy=*)(msExchPolicyOrder=2147483647))", {"gatewayProxy"})
                Dim defPolicy As SearchResult = searcher.FindOne
                If defPolicy IsNot Nothing Then
                    Return Common.GetSRStringProp(defPolicy, "gatewayProxy", vbCr, False).Split(vbCr)
                Else
                    Return {}
                End If
            End Using
        End Using
    End Function

#Region " System Mailbox Retrieval"
    ''' <summary>
    ''' Process-wide cache of results from SystemMailboxDetailsFromDatabase, keyed
    ''' case-insensitively by the database's distinguishedName. Only successful lookups are added,
    ''' so a failed database is looked up again on the next call. Entries are never removed.
    ''' </summary>
    Private Shared SystemMailboxDetailsCollection As New Dictionary(Of String, SystemMailboxDetails)(System.StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Builds the system mailbox and server details for one mailbox database. A cache hit returns
    ''' at once. Otherwise the database GUID is read, each global catalog is searched for a cn
    ''' ending in SystemMailbox{guid} (skipped when IsOffice365 is set), and the owning server's
    ''' serialNumber decides how the site and client access server names are filled. Errors are not
    ''' thrown to the caller: they are logged and returned as a fresh SystemMailboxDetails with
    ''' Lasterror set.
    ''' </summary>
    Public Shared Function SystemMailboxDetailsFromDatabase(HomeMDB As DirectoryEntry, IsOffice365 As Boolean) As SystemMailboxDetails
        ' The cache key must be read exactly as in the Add at the end of the Try, or hits will be
        ' missed.
        If SystemMailboxDetailsCollection.ContainsKey(Common.GetStringProp(HomeMDB, "distinguishedName", vbCr)) Then
            Return SystemMailboxDetailsCollection(Common.GetStringProp(HomeMDB, "distinguishedName", vbCr))
        End If
        Dim details As SystemMailboxDetails
        Try
            details = New SystemMailboxDetails
            Dim mdbGuid As String
            Try
                ' The raw objectGuid bytes feed Guid(Byte()), whose ToString gives the hyphenated
                ' form that the cn filter below expects.
                mdbGuid = New Guid(Common.GetBinaryProp(HomeMDB, "objectGuid", True)).ToString
            Catch ex As Exception
                Throw New Exception("Could not properly read the Active Directory GUID property 'objectGuid' on the MDB object " & Common.GetStringProp(HomeMDB, "distinguishedName", vbCr) & ". Make sure the object is valid and that you have rights to read attributes from it.", ex)
            End Try
            Dim configContainer As DirectoryEntry = Common.GetConfigContainer(HomeMDB, "")
            Common.GetDefaultRootEntry(configContainer)
            Dim gcs As DirectoryEntry() = ActiveDirectory.GetGCsInDomain(True, configContainer)
            Dim sysMbxResult As SearchResult = Nothing
            If Not IsOffice365 Then
                For Each gc As DirectoryEntry In gcs
                    Try
                        ' With mdbGuid g, the filter is (&(cn=*SystemMailbox{g})). Any prefix
                        ' before SystemMailbox matches, including the EllerixSystemMailbox names
                        ' preferred below.
                        Using searcher As DirectorySearcher = Common.CreateDirectorySearcher(True, gc, SearchScope.Subtree, "(&(cn=*SystemMailbox{" & mdbGuid & "}))", {"cn", "distinguishedName", "legacyExchangeDN", "networkAddress", "msExchMailboxGuid"})
                            Using results As SearchResultCollection = searcher.FindAll
                                If results IsNot Nothing Then
                                    ' Exactly one hit ends the loop over global catalogs. No hits
                                    ' leave sysMbxResult as Nothing, and the next catalog is
                                    ' tried.
                                    If results.Count = 1 Then
                                        sysMbxResult = results(0)
                                        If sysMbxResult IsNot Nothing Then
                                            Exit For
                                        End If
                                    ElseIf results.Count > 1 Then
                                        ' With several hits, a cn starting with "EllerixSystemMailbox"
                                        ' wins. If more than one does, the last one in result order is
                                        ' kept.
                                        For Each result As SearchResult In results.OfType(Of SearchResult)()
                                            If Common.GetSRStringProp(result, "cn", vbCr, False).StartsWith("EllerixSystemMailbox") Then
                                                sysMbxResult = result
                                            End If
                                        Next
                                        If sysMbxResult Is Nothing Then
                                            Throw New Exception("The mailbox database " & HomeMDB.Name & " has more than one matching System Mailbox. A single valid system mailbox is required and must be present. See http://support.microsoft.com/kb/316622 for information on correcting this issue.")
                                        End If
                                    End If
                                End If
                                End Using
                        End Using
                    Catch ex As Exception
                        ' Only the multiple-match error escapes, and it is recognised by its
                        ' message starting with "The mailbox database ". Other search errors, such
                        ' as an unreachable catalog, are swallowed so the next catalog is tried.
                        If ex.Message.StartsWith("The mailbox database ") Then
                            Throw
                        End If
                    End Try
                Next
                ' This is reached after every catalog has been tried. Without a result from any of
                ' them, the lookup fails for this database.
                If sysMbxResult Is Nothing Then
                    Throw New InvalidOperationException("The mailbox database " & HomeMDB.Name & " does not have a matching System Mailbox. A system mailbox is required and must be present. See http://support.microsoft.com/kb/316622 for information on correcting this issue.")
                End If
                details._systemMailboxLegDn = Common.GetSRStringProp(sysMbxResult, "legacyExchangeDN", vbCr, False)
                Try
                    ' Guid(Byte()) needs exactly 16 bytes of msExchMailboxGuid. Any other length
                    ' throws and is wrapped here with the object's DN.
                    details._systemMailboxGuid = New Guid(Common.GetSRBinaryProp(sysMbxResult, "msExchMailboxGuid", 0, True))
                Catch ex As Exception
                    Throw New Exception("Could not properly read the Active Directory GUID property 'msExchMailboxGuid' on the System Mailbox object " & Common.GetSRStringProp(sysMbxResult, "distinguishedName", vbCr, False) & ". Make sure the object is valid and that you have rights to read attributes from it.", ex)
                End Try
            End If
            ' The owning server is bound from the DN in msExchOwningServer through
            ' Common.CloneDirEntry relative to HomeMDB. This also runs when IsOffice365 skipped
            ' the mailbox search.
            Dim server As DirectoryEntry = Common.CloneDirEntry(HomeMDB, Common.GetStringProp(HomeMDB, "msExchOwningServer", vbCr), "")
            details._systemMailboxServer = server
            details._systemMailboxServerLegDN = Common.GetStringProp(server, "legacyExchangeDN", vbCr)
            details._systemMailboxServerDistinguishedName = Common.GetStringProp(server, "distinguishedName", vbCr)
            details._systemMailboxDatabaseDistinguishedName = Common.GetStringProp(HomeMDB, "distinguishedName", vbCr)
            ' serialNumber is matched on "ersion n" substrings. "Version 8" records only the site,
            ' "Version 14" adds the 2010 client access servers of that site, and "Version 15"
            ' picks a server list by minor version. Any other serial records just the server's own
            ' FQDN.
            If Common.GetStringProp(server, "SerialNumber", vbCr).Contains("ersion 8") Then
                Dim site As String = Common.GetStringProp(server, "msExchServerSite", vbCr)
                If Not String.IsNullOrEmpty(site) Then
                    details._systemMailboxServerSite = site
                End If
            ElseIf Common.GetStringProp(server, "SerialNumber", vbCr).Contains("ersion 14") Then
                Dim site As String = Common.GetStringProp(server, "msExchServerSite", vbCr)
                If Not String.IsNullOrEmpty(site) Then
                    details._systemMailboxServerSite = site
                    Dim casServers As DirectoryEntry() = Common.Get2010CASServersForSite(configContainer, site)
                    Dim serverNames As New List(Of String)
                    For Each casServer As DirectoryEntry In casServers
                        serverNames.Add(Common.GetFQDNFromNetworkAddress(casServer.Properties("networkAddress")))
                    Next
                    details._systemMailboxServers = serverNames.ToArray
                End If
            ElseIf Common.GetStringProp(server, "SerialNumber", vbCr).Contains("ersion 15") Then
                Dim site As String = Common.GetStringProp(server, "msExchServerSite", vbCr)
                If Not String.IsNullOrEmpty(site) Then
                    details._systemMailboxServerSite = site
                    Dim casServers As DirectoryEntry() = Nothing
                    ' 15.2 is tested before 15.1, and any other 15.x serial falls through to the
                    ' 2013 lookup.
                    If Common.GetStringProp(server, "SerialNumber", vbCr).Contains("ersion 15.2") Then
                        casServers = Common.Get2019CASServersForSite(configContainer, site)
                    ElseIf Common.GetStringProp(server, "SerialNumber", vbCr).Contains("ersion 15.1") Then
                        casServers = Common.Get2016CASServersForSite(configContainer, site)
                    Else
                        casServers = Common.Get2013CASServersForSite(configContainer, site)
                    End If
                    Dim serverNames As New List(Of String)
                    For Each casServer As DirectoryEntry In casServers
                        serverNames.Add(Common.GetFQDNFromNetworkAddress(casServer.Properties("networkAddress")))
                    Next
                    details._systemMailboxServers = serverNames.ToArray
                End If
            Else
                ' Servers matching none of the versions get a one-element list with their own
                ' FQDN. For version 8, or when the site is empty, SystemMailboxServers stays
                ' Nothing.
                details._systemMailboxServers = {Common.GetFQDNFromNetworkAddress(server.Properties("networkAddress"))}
            End If
            SystemMailboxDetailsCollection.Add(Common.GetStringProp(HomeMDB, "distinguishedName", vbCr), details)
        Catch ex As Exception
            File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
            ' The partly filled details are discarded. Callers check HadError and Lasterror
            ' instead of catching an exception.
            details = New SystemMailboxDetails
            details._Lasterror = ex
        End Try
        Return details
    End Function

#End Region

    ''' <summary>
    ''' Extracts the trailing "ou=...,o=..." pair of a comma-form DN and returns it lower-cased and
    ''' trimmed, or an empty string when the DN does not end in an o= component. The class [ -ÿ]
    ''' spans U+0020 to U+00FF, commas included. For example, "cn=Srv,ou=First Site,o=Org" gives
    ''' "ou=first site,o=org". Matching starts at the leftmost "ou=", so a DN with two ou components
    ''' yields a Site group spanning both.
    ''' </summary>
    Public Shared Function GetSiteDn(dn As String) As String
        Dim pattern As String = "ou=(?<Site>[ -ÿ]+?),o=(?<org>[ -ÿ]+)$"
        Dim options As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Dim sb As New System.Text.StringBuilder
        Dim siteMatch As Match = Regex.Match(dn, pattern, options)
        If siteMatch.Success Then
            sb.Append("ou=")
            sb.Append(siteMatch.Groups("Site").Value.ToLower.Trim)
            sb.Append(",o=")
            sb.Append(siteMatch.Groups("org").Value.ToLower.Trim)
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Walks from the server to its first protocolCfgSharedServer child, then to that child's first
    ''' msExchProtocolCfgHTTPContainer, then to the RPC vdir whose metabase path ends in
    ''' w3svc/1/root/rpc. It returns whether bit 1 of that vdir's msExchRpcHttpFlags is set: flags 3
    ''' give True, flags 2 give False. A non-server object, or no matching vdir, returns False.
    ''' </summary>
    Public Shared Function SSLOffloading(CAS As DirectoryEntry) As Boolean
        If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
            Return False
        End If
        Dim protocolsContainer As DirectoryEntry = Nothing
        For Each protocolsContainer In CAS.Children
            If protocolsContainer.SchemaClassName.Equals("protocolCfgSharedServer", StringComparison.OrdinalIgnoreCase) Then
                Exit For
            End If
        Next
        If protocolsContainer IsNot Nothing Then
            Using protocolsContainer
                Dim httpContainer As DirectoryEntry = Nothing
                For Each httpContainer In protocolsContainer.Children
                    If httpContainer.SchemaClassName.Equals("msExchProtocolCfgHTTPContainer", StringComparison.OrdinalIgnoreCase) Then
                        Exit For
                    End If
                Next
                If httpContainer IsNot Nothing Then
                    Using httpContainer
                        Dim rpcVDir As DirectoryEntry = Nothing
                        For Each childEntry As DirectoryEntry In httpContainer.Children
                            ' Like with a lower-cased left side makes the match case-insensitive,
                            ' so the pattern on the right must stay lower case.
                            If childEntry.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory", StringComparison.OrdinalIgnoreCase) AndAlso Common.GetStringProp(childEntry, "msExchMetabasePath", vbCr).ToLower Like "*w3svc/1/root/rpc" Then
                                rpcVDir = childEntry
                                Exit For
                            End If
                        Next
                        If rpcVDir IsNot Nothing Then
                            Using rpcVDir
                                Return (Common.GetInt32Prop(rpcVDir, "msExchRpcHttpFlags") And 1) <> 0
                            End Using
                        End If
                    End Using
                End If
            End Using
        End If
        Return False
    End Function

    ''' <summary>
    ''' Binds to the RootDSE of DC on the given port, with optional credentials, and returns the
    ''' named attribute or an empty string when RootDSE lacks it. In Visual Basic, Nothing compares
    ''' equal to String.Empty, so a Nothing DC is rejected with the same ArgumentNullException. A
    ''' bind that returns Nothing becomes ActiveDirectoryOperationException.
    ''' </summary>
    Public Shared Function GetNamingContextFromRootDse(DC As String, contextName As String, Optional Port As Integer = 389, Optional Username As String = "", Optional password As String = "", Optional domain As String = "") As String
        If DC = String.Empty Then
            Throw New ArgumentNullException("DC")
        End If
        Using rootDse As DirectoryEntry = Common.GetAdObject("LDAP://" & DC & ":" & Port.ToString & "/RootDse", domain, Username, password, False, False, Nothing)
            If rootDse Is Nothing Then Throw New ActiveDirectoryOperationException("Unable to bind to the RootDSE of " & DC & ".")
            If rootDse.Properties.Contains(contextName) Then
                Return CStr(rootDse.Properties(contextName).Value)
            Else
                Return String.Empty
            End If
        End Using
    End Function

    ''' <summary>
    ''' Wrapper that asks GetNamingContextFromRootDse for configurationNamingContext with the same
    ''' port and credentials.
    ''' </summary>
    Public Shared Function GetConfigNamingContextDn(DC As String, Optional Port As Integer = 389, Optional Username As String = "", Optional password As String = "", Optional domain As String = "") As String
        If DC = String.Empty Then
            Throw New ArgumentNullException("DC")
        End If
        Return GetNamingContextFromRootDse(DC, "configurationNamingContext", Port, Username, password, domain)
    End Function

    ''' <summary>
    ''' Returns an entry's addresses in "type:address" form. Normally they come from proxyAddresses
    ''' split on vbCr. For Is55Object they are assembled from otherMailbox, from rfc822Mailbox as
    ''' SMTP: and from textEncodedORaddress as X400:. A Nothing entry, a missing proxyAddresses in
    ''' the normal mode, or any exception gives an empty array.
    ''' </summary>
    Private Shared Function GetProxyAddressesFromDirEntry(DirEntry As DirectoryEntry, Optional Is55Object As Boolean = False) As String()
        If DirEntry Is Nothing Then
            Return New String() {}
        ElseIf Not Is55Object AndAlso Common.GetStringProp(DirEntry, "proxyAddresses", vbCr) = "" Then
            Return New String() {}
        End If
        Try
            Dim addresses As New List(Of String)
            If Not Is55Object Then
                For Each address As String In Common.GetStringProp(DirEntry, "proxyAddresses", vbCr).Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                    addresses.Add(address)
                Next
            Else
                If Common.GetStringProp(DirEntry, "otherMailbox", vbCr) <> "" Then
                    For Each otherMailbox As String In Common.GetStringProp(DirEntry, "otherMailbox", vbCr).Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                        ' otherMailbox values have the form "type$address", and values without "$"
                        ' are dropped. "MS$A/B/C" becomes "MS:A/B/C", and "X$a$b" becomes "X:a$b"
                        ' because parts after the second are re-joined with "$".
                        ' RemoveEmptyEntries drops empty pieces, so "X$$b" becomes "X:b".
                        If otherMailbox.Contains("$") Then
                            Dim parts As String() = otherMailbox.Split("$".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                            Dim address As String = String.Empty
                            For i As Integer = 0 To parts.Length - 1
                                If i = 1 Then
                                    address &= ":"
                                End If
                                If i > 1 Then
                                    address = address & "$" & parts(i)
                                Else
                                    address &= parts(i)
                                End If
                            Next
                            addresses.Add(address)
                        End If
                    Next
                End If
                If Common.GetStringProp(DirEntry, "rfc822Mailbox", vbCr) <> "" Then
                    addresses.Add("SMTP:" & Common.GetStringProp(DirEntry, "rfc822Mailbox", vbCr))
                End If
                If Common.GetStringProp(DirEntry, "textEncodedORaddress", vbCr) <> "" Then
                    addresses.Add("X400:" & Common.GetStringProp(DirEntry, "textEncodedORaddress", vbCr))
                End If
            End If
            Return addresses.ToArray
        Catch
            Return New String() {}
        End Try
    End Function

    ''' <summary>
    ''' Returns a 15-slot array in which index i - 1 holds extensionAttribute i. An unset attribute
    ''' leaves its slot Nothing, while a read that throws stores an empty string, so callers should
    ''' treat both as empty.
    ''' </summary>
    Public Shared Function GetExtensionAttributesFromDirEntry(DE As DirectoryEntry, Optional Is55 As Boolean = False) As String()
        Dim attributes(14) As String
        For i As Integer = 1 To 15
            Try
                If Common.GetStringProp(DE, "extensionAttribute" & i.ToString, vbCr) <> "" Then
                    attributes(i - 1) = Common.GetStringProp(DE, "extensionAttribute" & i.ToString, vbCr)
                End If
            Catch ex As Exception
                attributes(i - 1) = ""
            End Try
        Next
        Return attributes
    End Function

    ''' <summary>
    ''' Checks for a direct child with the given cn, adding the "cn=" prefix when it is missing
    ''' (compared ignoring case). Children.Find throws rather than returning Nothing for a missing
    ''' child. Absence is therefore recognised from NoSuchObjectOnServer with extended error 8333,
    ''' and every other failure propagates.
    ''' </summary>
    Public Shared Function DoesObjectExistInContainer(de As DirectoryEntry, ObjectCN As String) As Boolean
        If de Is Nothing Then
            Throw New ArgumentException("DE")
        End If
        If ObjectCN = String.Empty Then
            Throw New ArgumentException("ObjectCN")
        End If
        If Not ObjectCN.StartsWith("cn=", StringComparison.InvariantCultureIgnoreCase) Then
            ObjectCN = "cn=" & ObjectCN
        End If
        Try
            If de.Children.Find(ObjectCN) IsNot Nothing Then
                Return True
            End If
            Return False
        Catch ex As System.DirectoryServices.DirectoryServicesCOMException
            If ex.ErrorCode = ErrorCode.NoSuchObjectOnServer AndAlso ex.ExtendedError = 8333 Then
                Return False
            End If
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Probes write access by creating a child with a random GUID cn, committing it, and then
    ''' removing it. For Is55 the probe is a Remote-Address object with random uid and
    ''' Target-Address values; otherwise it is a plain container. Any exception returns False. If
    ''' the create commits but the removal fails, the method returns False and the probe object
    ''' stays in the container.
    ''' </summary>
    Public Shared Function VerifyWriteContainer(De As DirectoryEntry, Optional Is55 As Boolean = False) As Boolean
        Dim testCN As String = "cn=" & Guid.NewGuid.ToString
        Dim testEntry As DirectoryEntry = Nothing
        Try
            If Is55 Then
                testEntry = De.Children.Add(testCN, "Remote-Address")
                testEntry.Properties("uid").Value = Guid.NewGuid.ToString
                ' The Target-Address local part is a GUID with its dashes stripped, which leaves
                ' 32 hex digits before the fixed domain.
                testEntry.Properties("Target-Address").Value = Guid.NewGuid.ToString.Replace("-", "").Replace("{", "").Replace("}", "") & "@ellerix.example"
            Else
                testEntry = De.Children.Add(testCN, "container")
            End If
            testEntry.CommitChanges()
            De.Children.Remove(testEntry)
            De.CommitChanges()
            testEntry.Dispose()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function VerifyWriteContainer(ContainerPath As String, Optional UserName As String = "", Optional domain As String = "", Optional Password As String = "", Optional Is55 As Boolean = False) As Boolean
        Dim result As Boolean = False
        If ContainerPath <> String.Empty Then
            If Not ContainerPath.StartsWith("LDAP://") Then
                ContainerPath = "LDAP://" & ContainerPath
            End If
            Dim containerEntry As DirectoryEntry = Nothing
            If UserName <> String.Empty Then
                Try
                    containerEntry = Common.GetAdObject(ContainerPath, domain, UserName, Password, Is55, False, Nothing)
                Catch ex As Exception
                    Return result
                End Try
            Else
                Try
                    containerEntry = New DirectoryEntry(ContainerPath)
                    ' DirectoryEntry binds lazily. Reading NativeGuid forces the bind, so a bad
                    ' path or denied access shows up here as False instead of inside the probe.
                    containerEntry.NativeGuid.ToString()
                Catch ex As Exception
                    Return result
                End Try
            End If
            If containerEntry IsNot Nothing Then
                result = VerifyWriteContainer(containerEntry, Is55)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Searches the whole global catalog for the object with that distinguishedName and returns its
    ''' first DisplayName value. An empty path, a Nothing catalog, no match, or any exception all
    ''' give an empty string. That includes an object that has no DisplayName.
    ''' </summary>
    Public Shared Function GetDisplayNameFromDN(adObjectPath As String, gc As GlobalCatalog) As String
        Dim displayName As String = String.Empty
        If adObjectPath <> String.Empty AndAlso gc IsNot Nothing Then
            Try
                ' Both the searcher and its SearchRoot are disposed when the block ends.
                Using searcher As DirectorySearcher = gc.GetDirectorySearcher, searchRoot As DirectoryEntry = searcher.SearchRoot
                    Dim result As SearchResult = Nothing
                    searcher.PropertiesToLoad.Add("DisplayName")
                    searcher.SearchScope = SearchScope.Subtree
                    searcher.PageSize = 99
                    searcher.ReferralChasing = ReferralChasingOption.External
                    ' The DN is escaped so that parentheses, asterisks and backslashes in it are
                    ' matched literally inside the equality filter.
                    searcher.Filter = "(distinguishedName=" & EscapeLdapFilterValue(adObjectPath) & ")"
                    result = searcher.FindOne
                    If result IsNot Nothing Then
                        Return result.Properties("DisplayName")(0).ToString
                    End If
                End Using
            Catch ex As Exception
            End Try
        End If
        Return displayName
    End Function

    ''' <summary>
    ''' Escapes \, *, (, ) and NUL for use inside an LDAP filter value. The backslash is replaced
    ''' first, so the backslashes added by later replacements are not escaped again. For example,
    ''' "a(b)*" becomes "a\28b\29\2a".
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(value As String) As String
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    ''' <summary>
    ''' Matches one RDN: a one- or two-letter attribute, "=", then characters in U+0020–U+00FF up
    ''' to, but not including, a comma followed by another short attribute and "=". A comma inside a
    ''' value stays in the value unless it looks like the start of the next RDN.
    ''' </summary>
    Private Shared rxDN As New Regex("[a-z]{1,2}=(?:[ -ÿ](?!,[a-z]{1,2}=))*[ -ÿ]", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or RegexOptions.Compiled)
    ''' <summary>
    ''' Converts a comma-form DN into slash form, reversing the order by inserting each RDN at the
    ''' front. For example, "cn=User,ou=Site,o=Org" gives "/o=Org/ou=Site/cn=User". An RDN whose
    ''' value ends in a double quote is split at its first "=" and the quotes are trimmed, so cn="A,
    ''' B" becomes /cn=A, B.
    ''' </summary>
    Public Shared Function ConvertDNtoX500(DN As String) As String
        Dim x500 As New System.Text.StringBuilder
        For Each rattEq As Match In rxDN.Matches(DN)
            If rattEq.Value.EndsWith(Chr(34)) Then
                Dim ratt As String() = rattEq.Value.Split(New Char() {CChar("=")}, 2)
                x500.Insert(0, "/" & ratt(0) & "=" & ratt(1).Trim(Chr(34)))
            Else
                x500.Insert(0, "/" & rattEq.Value)
            End If
        Next
        Return x500.ToString
    End Function

    ''' <summary>
    ''' Creates a user under ContainerDE in two commits. The first writes only cn and
    ''' samAccountName. The second, once the object exists, sets a random password through the ADSI
    ''' setPassword call and writes userAccountControl from ADAccountStatus. An existing object is
    ''' reported with one of three messages chosen by samAccountName prefix, and a server refusal
    ''' maps to ServerUnwillingToProcessRequest. Anything else is rethrown wrapped with the same
    ''' message. If the second step fails, the user from the first commit remains.
    ''' </summary>
    Public Shared Function CreateAccount(ContainerDE As DirectoryEntry, CN As String, SamAccountName As String, IsDryRun As Boolean, Optional ADAccountStatus As UserStatus = UserStatus.Enable) As DirectoryEntry
        Dim de As DirectoryEntry
        Try
            If Not CN.StartsWith("cn=", StringComparison.OrdinalIgnoreCase) Then CN = "cn=" & CN
            de = ContainerDE.Children.Add(CN, "user")
            de.Properties("SamAccountName").Value = SamAccountName
            ' setPassword needs the object to exist on the server, which is why this commit comes
            ' before the password step.
            de.CommitChanges()
        Catch ex As System.DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = ErrorCode.ObjectAlreadyExist
            If SamAccountName.StartsWith("DRU_") Then
                Throw New Exception(String.Format(CStr(UserAlreadyExistInTargetDryRun), SamAccountName))
            ElseIf SamAccountName.StartsWith("PHU_") Then
                Throw New Exception(String.Format(CStr(UserAlreadyExistInTargetItraOrg), SamAccountName))
            Else
                Throw New Exception(String.Format(CStr(UserAlreadyExistInTarget), SamAccountName))
            End If
        Catch ex As System.DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = ErrorCode.ServerIsUnwillingToProcessRequest
            Throw New Exception(ServerUnwillingToProcessRequest)
        Catch ex As Exception
            Throw New Exception(ex.Message.ToString, ex)
        End Try
        Try
            Dim password As String = NewAccountPassword()
            de.Invoke("setPassword", password)
            ' The status number is written straight into userAccountControl and committed together
            ' with the new password.
            de.Properties("userAccountControl").Value = ADAccountStatus
            de.CommitChanges()
        Catch ex As System.DirectoryServices.DirectoryServicesCOMException When ex.ErrorCode = ErrorCode.ServerIsUnwillingToProcessRequest
            Throw New Exception(ServerUnwillingToProcessRequest)
        Catch ex As Exception
            Throw New Exception(ex.Message.ToString, ex)
        End Try
        Return de
    End Function

    ''' <summary>
    ''' Builds a 32-character password from 32 random bytes. Character i comes from set i Mod 4,
    ''' indexed by the byte Mod the set's length, so each set contributes exactly 8 characters. For
    ''' example, i = 5 uses the lower-case set of 25 letters, and a byte of 200 gives 200 Mod 25 =
    ''' 0, which is "a".
    ''' </summary>
    Private Shared Function NewAccountPassword() As String
        ' The sets leave out I, O, l, 0 and 1.
        Dim sets As String() = {"ABCDEFGHJKLMNPQRSTUVWXYZ", "abcdefghijkmnopqrstuvwxyz", "23456789", "!#%+-=?_"}
        Dim bytes(31) As Byte
        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider
            rng.GetBytes(bytes)
        End Using
        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To bytes.Length - 1
            Dim chars As String = sets(i Mod sets.Length)
            sb.Append(chars(bytes(i) Mod chars.Length))
        Next
        Return sb.ToString
    End Function

    Private Shared Function GetEllerixSystemMailboxUPN(ExchangeVersionNumber As Integer, Optional domain As String = "mailbox.migration.local") As String
        Return "50726961-736f-6674-5379-7374656d4d42-" & ExchangeVersionNumber & "@" & domain
    End Function

    ''' <summary>
    ''' Finds or creates the Ellerix placeholder user for one Exchange version and stamps it with
    ''' mailbox attributes modelled on an existing system mailbox. The user must exist, found by cn
    ''' or created, before any SetProp. The legacyExchangeDN and home server come from the first
    ''' msExchSystemMailbox in the global catalog, and homeMDB from the first server of that version
    ''' with hosted databases. Everything is written in one final commit. Errors before the commit
    ''' propagate as exceptions; a failed commit is logged and yields False.
    ''' </summary>
    Public Shared Function CreateEllerixSystemMailbox(sysmbxEntry As DirectoryEntry, ExchangeVersionNumber As Integer, Optional ByRef MailboxSMTP As String = "") As Boolean
        Dim SerialNumberFromVersion As String = ""
        ' Maps the version year to a serialNumber wildcard for the server search below. Other
        ' years leave it empty.
        Select Case ExchangeVersionNumber
            Case 2010
                SerialNumberFromVersion = "Version 14*"
            Case 2013
                SerialNumberFromVersion = "Version 15.0*"
            Case 2016
                SerialNumberFromVersion = "Version 15.1*"
            Case 2019
                SerialNumberFromVersion = "Version 15.2*"
        End Select
        ' For 2016 the template gives Ellerix2016SystemMailbox[...], which serves as both the cn
        ' and the displayName.
        Dim MailboxDN As String = String.Format(CType(EllerixSystemMailboxNameTemplate, String), ExchangeVersionNumber)
        Dim mbxDomain As String = Common.GetNetBIOSDomainNameFromDirObject(sysmbxEntry)
        ' devDN is the UPN built with "<NetBIOS name>.migration.local" as the domain, so each
        ' domain gets its own placeholder address.
        Dim devDN As String = GetEllerixSystemMailboxUPN(ExchangeVersionNumber, mbxDomain & ".migration.local")
        ' Removing dashes and brackets leaves one unbroken alphanumeric token:
        ' Ellerix2016SystemMailbox followed by the bracketed text without its dashes.
        Dim NickName As String = MailboxDN.Replace("-", "").Replace("[", "").Replace("]", "")
        Dim rootdseEntry As DirectoryEntry = Common.CloneDirEntry(sysmbxEntry, "/RootDSE", "")
        'root domain is the default domain - doesn't need to target a specific domain since we don't care where it goes.
        Dim rootDomainObj As DirectoryEntry = Common.GetDefaultRootEntry(sysmbxEntry)

        Dim gcObj As DirectoryEntry = ActiveDirectory.GetFirstGCInDomain(rootdseEntry, True, Nothing)
        Dim rootDomainObjDn As String = Common.GetStringProp(rootDomainObj, "distinguishedName", vbCr)
        Dim ConfigPartitionObj As DirectoryEntry = Common.GetConfigContainer(sysmbxEntry, "")
        Dim dcFqdn As String = Common.GetStringProp(rootdseEntry, "dnsHostName", vbCr)
        ' Logging is opt-in: lines are appended only if CreateSysMbx.txt already exists beside the
        ' executable.
        Dim infoLog As Action(Of String) = Sub(msg)
                                              If IO.File.Exists(My.Application.Info.DirectoryPath & "\CreateSysMbx.txt") Then
                                                  File.AppendAllText(My.Application.Info.DirectoryPath & "\CreateSysMbx.txt", Date.Now.ToString("s") & ":: " & msg & vbCrLf)
                                              End If
                                          End Sub
        infoLog.Invoke("Searching " & rootDomainObj.Path & " for: (&(cn=Ellerix" & ExchangeVersionNumber & "SystemMailbox*))")
        ' The search matches on a cn prefix across the whole default domain, so a placeholder
        ' moved to another container is still found. FindOne takes the first match if there are
        ' several.
        Dim userSearcher As DirectorySearcher = Common.CreateDirectorySearcher(True, rootDomainObj, SearchScope.Subtree, "(&(cn=Ellerix" & ExchangeVersionNumber & "SystemMailbox*))", New String() {})
        Using userSearcher
            Dim systemMailbox As DirectoryEntry
            Dim result As SearchResult = userSearcher.FindOne
            If result IsNot Nothing Then 'user exist; get the de
                systemMailbox = result.GetDirectoryEntry
            Else
                infoLog.Invoke("Existing ellerix system malibox object was not found...attempting to create...")
                Dim Container As String = "cn=Users"
                infoLog.Invoke("Default container text is: " & Container)
                infoLog.Invoke("Domain DN is: " & rootDomainObjDn)
                infoLog.Invoke("Attempting to open registry path: Software\Ellerix\LDAP\Control\EllerixSystemMailbox")
                ' CreateSubKey opens the key under HKCU, creating it if needed. The container is
                ' read from a value named after the domain DN and defaults to cn=Users. A "Last
                ' use of: <domain DN>" value records the time and the container used.
                Using SmBxSubKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Ellerix\LDAP\Control\EllerixSystemMailbox")
                    If SmBxSubKey IsNot Nothing Then
                        infoLog.Invoke("Registry key opened successfully.")

                        Container = CType(SmBxSubKey.GetValue(rootDomainObjDn, "cn=Users"), String)
                        infoLog.Invoke("System Mailbox container text from registry is: " & Container)
                        SmBxSubKey.SetValue("Last use of: " & rootDomainObjDn, Date.Now.ToString("s") & "; Container = " & Container)
                        infoLog.Invoke("Log text written to registry")
                    Else
                        infoLog.Invoke("Failed to open the registry key.  No error reason is provided from the .NET framework.")
                    End If
                End Using
                Dim objToFind As DirectoryEntry
                ' cn=Users is looked up as a child of the domain root. Any other registry value is
                ' handed to Common.CloneDirEntry instead of being treated as a child name.
                If Container.Equals("cn=users", StringComparison.OrdinalIgnoreCase) Then
                    infoLog.Invoke("Using '" & Container & "' container for creation of the Ellerix System Mailbox...")
                    objToFind = rootDomainObj.Children.Find(Container)
                Else
                    infoLog.Invoke("Using '" & Container & "' for creation of the Ellerix System Mailbox...")
                    objToFind = Common.CloneDirEntry(rootDomainObj, Container, "")
                End If
                Try
                    ' The account is created disabled, with a samAccountName of "PS-MBX-SA-" plus
                    ' devDN's hash as 8 hex digits. For example, a hash of &H1A2B3C4D gives
                    ' PS-MBX-SA-1A2B3C4D. The same value is written again below unless
                    ' SkipSAMAccountName is set.
                    systemMailbox = Utilities.CreateAccount(objToFind, MailboxDN, "PS-MBX-SA-" & devDN.GetHashCode.ToString("X8"), False, UserStatus.Disable)
                Catch ex As Exception When ex.Message.Contains("already exist")
                    ' On a name collision, the existing child with that cn is bound and updated
                    ' instead of a new one.
                    systemMailbox = objToFind.Children.Find("cn=" & MailboxDN)
                End Try

            End If
            ' The searcher is reused: its filter and root now target any msExchSystemMailbox in
            ' the global catalog. That object's legacyExchangeDN and home server serve as the
            ' template.
            userSearcher.Filter = "(&(objectclass=msExchSystemMailbox))"
            userSearcher.SearchRoot = gcObj
            Dim sysMbxSR As SearchResult = userSearcher.FindOne
            If sysMbxSR Is Nothing Then
                Throw New InvalidOperationException("No system mailbox object was found in the global catalog.")
            End If
            Dim SysMBX As DirectoryEntry = sysMbxSR.GetDirectoryEntry
            Dim SysMBXLegDN As String = Common.GetStringProp(SysMBX, "legacyExchangeDN", vbCr)
            Dim SysMBXHomeSrvr As String = Common.GetStringProp(SysMBX, "msExchHomeServerName", vbCr)

            Common.SetProp(systemMailbox, "adminDescription", "User_" & MailboxDN, True)
            Common.SetProp(systemMailbox, "description", "(DO NOT DELETE) This account was created by Ellerix to provide an AutoDiscover Template for migration.", True)
            Common.SetProp(systemMailbox, "displayName", MailboxDN, True)
            ' Everything after "cn=recipients/cn=" is replaced by devDN. For example,
            ' "/o=Org/ou=Site/cn=Recipients/cn=SystemMailbox{x}" becomes
            ' "/o=Org/ou=Site/cn=Recipients/cn=" followed by devDN. A value without that marker is
            ' written unchanged.
            Common.SetProp(systemMailbox, "legacyExchangeDN", Regex.Replace(SysMBXLegDN, "(?<=cn=recipients/cn=).+", devDN, RegexOptions.IgnoreCase), True)

            'Get the CAS Server - Need this to set homeMDB
            userSearcher.SearchRoot = ConfigPartitionObj
            ' Only the first server of the matching version with a non-empty msExchHostServerBL
            ' sets homeMDB. If no server has one, homeMDB is not written here.
            userSearcher.Filter = "(&(objectcategory=msExchExchangeServer)(serialNumber=" & SerialNumberFromVersion & "))"
            userSearcher.PropertiesToLoad.Clear()
            userSearcher.PropertiesToLoad.Add("msExchHostServerBL")
            Using srCAS As SearchResultCollection = userSearcher.FindAll
                For Each CASServer As SearchResult In srCAS
                    ' Multiple back-link values come back joined with the "%%%%" separator.
                    Dim Database As String = Common.GetSRStringProp(CASServer, "msExchHostServerBL", "%%%%", False)
                    If Not String.IsNullOrEmpty(Database) Then
                        ' Drops everything up to the first comma, then cuts at the separator. For
                        ' example, "cn=A,cn=DB1,cn=Databases%%%%cn=B,..." gives
                        ' "cn=DB1,cn=Databases".
                        Dim MDB As String = Database.Substring(Database.IndexOf(",") + 1)
                        If MDB.Contains("%%%%") Then
                            MDB = MDB.Substring(0, MDB.IndexOf("%%%%"))
                        End If
                        Common.SetProp(systemMailbox, "homeMDB", MDB, True)
                        Exit For
                    End If
                Next
            End Using

            Common.SetProp(systemMailbox, "mail", devDN, True)
            Common.SetProp(systemMailbox, "mailNickName", NickName, True)
            Common.SetProp(systemMailbox, "msExchPoliciesIncluded", {"{26491cfc-9e50-4857-861b-0cb8df22b5d7}"}, True)
            Common.SetProp(systemMailbox, "msExchRecipientTypeDetails", 88888888, True)
            Common.SetProp(systemMailbox, "msExchVersion", 88218628259840, True)
            Common.SetProp(systemMailbox, "msExchHomeServerName", SysMBXHomeSrvr, True)

            ' An existing 16-byte GUID is kept, so reruns leave it unchanged. Any other length,
            ' including an empty value, is replaced by a new random GUID.
            If Common.GetBinaryProp(systemMailbox, "msExchMailboxGuid", True).Length <> 16 Then
                Common.SetProp(systemMailbox, "msExchMailboxGuid", Guid.NewGuid.ToByteArray, True)
            End If
            ' proxyAddresses is set to a single SMTP: entry of devDN, the same address written to
            ' mail and userPrincipalName.
            Common.SetProp(systemMailbox, "proxyAddresses", {"SMTP:" + devDN}, True)

            Dim skipSam As Boolean = False
            Using spMbxSubKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Ellerix\LDAP\Control\EllerixSystemMailbox")
                If spMbxSubKey IsNot Nothing Then
                    ' A non-zero SkipSAMAccountName value skips rewriting samAccountName.
                    ' Converting the stored value to Boolean treats 0 as False.
                    skipSam = CType(spMbxSubKey.GetValue("SkipSAMAccountName", 0), Boolean)
                End If
            End Using
            If skipSam = False Then
                Common.SetProp(systemMailbox, "samAccountName", "PS-MBX-SA-" & devDN.GetHashCode.ToString("X8"), True)
            End If

            'disabled normal account whose password never expires
            Common.SetProp(systemMailbox, "userAccountControl", 66050, True)
            Common.SetProp(systemMailbox, "userPrincipalName", devDN, True)

            Try
                ' All attributes set above are written in this one commit. MailboxSMTP is updated
                ' only after the commit succeeds.
                systemMailbox.CommitChanges()
                MailboxSMTP = devDN
                Return True
            Catch ex As Exception
                ' After logging, the method reaches End Function without a Return, so the caller
                ' gets False.
                File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.CreateEllerixSystemMailbox" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Returns Autodiscover XML for the placeholder mailbox, with user and server details rewritten
    ''' to point at the entry passed in, or a string starting with "ERROR". The version comes from
    ''' the serialNumber of the server owning the entry's homeMDB. That version and the entry's
    ''' NetBIOS domain rebuild the same UPN that CreateEllerixSystemMailbox uses. If the first
    ''' request returns nothing or an ERROR string, the placeholder is created or refreshed and the
    ''' request is repeated once.
    ''' </summary>
    Public Shared Function GetSystemMailboxAutoDisoverXml(systemMailboxEntry As DirectoryEntry, autoDiscoverHostOrURL As String, autoDiscoverCreds As NetworkCredential) As String
        '######################################################################################
        Dim txtResult As String = ""
        Dim dnMailstores As String = Common.GetStringProp(systemMailboxEntry, "homeMDB", vbCr)
        Dim dbDe As DirectoryEntry = Common.CloneDirEntry(systemMailboxEntry, dnMailstores, "LDAP")
        Dim casDn As String = Common.GetStringProp(dbDe, "msExchOwningServer", vbCr)
        Dim CasDE As DirectoryEntry = Common.CloneDirEntry(dbDe, casDn, "")
        Dim CasFqdn As String = Common.GetFQDNFromNetworkAddress(CasDE)
        Dim verserial As String = Common.GetStringProp(CasDE, "serialNumber", vbCr)
        ' An Integer initialised from Nothing is 0. A serial matching none of the versions leaves
        ' 0, which then appears in the UPN as "-0@".
        Dim serverVersion As Integer = Nothing
        If verserial.Contains("ersion 14") Then
            serverVersion = 2010
        ElseIf verserial.Contains("ersion 15.0") Then
            serverVersion = 2013
        ElseIf verserial.Contains("ersion 15.1") Then
            serverVersion = 2016
        ElseIf verserial.Contains("ersion 15.2") Then
            serverVersion = 2019
        End If
        Dim networkAddress As String = ""
        Dim domainToUse As String = Common.GetNetBIOSDomainNameFromDirObject(systemMailboxEntry)
        Dim sysMbxDevDN As String = GetEllerixSystemMailboxUPN(serverVersion, domainToUse & ".migration.local")
        txtResult = AutoDiscoverUtils.GetAutodiscoverXML(sysMbxDevDN, autoDiscoverHostOrURL, autoDiscoverCreds, AutoDiscoverUtils.OutlookSupportsMapiHttp(), "")
        If String.IsNullOrEmpty(txtResult) OrElse txtResult.StartsWith("ERROR") Then
            Try
                ' Only an exception stops the retry here; a False result still goes on to the
                ' second request.
                Utilities.CreateEllerixSystemMailbox(Common.GetDefaultRootEntry(dbDe), serverVersion, networkAddress)
            Catch ex As Exception
                Dim AlternateContainer As String = "cn=Users"
                Using sysMbxSubKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Ellerix\LDAP\Control")
                    If sysMbxSubKey IsNot Nothing Then
                        AlternateContainer = CType(sysMbxSubKey.GetValue("EllerixSystemMailboxLocation", "cn=Users"), String)
                    End If
                End Using
                Return "ERROR: Unable to create the Ellerix System Mailbox object in the following location: " & AlternateContainer & Environment.NewLine & ex.Message
            End Try
            txtResult = AutoDiscoverUtils.GetAutodiscoverXML(sysMbxDevDN, autoDiscoverHostOrURL, autoDiscoverCreds, AutoDiscoverUtils.OutlookSupportsMapiHttp(), "")
        End If
        '######################################
        'END AUTODISCOVER PLACEHOLDER USER CREATION
        '######################################
        'BEGIN WIZARD SPECIFIC AUTODISCOVER QUERIES
        '######################################
        Dim pattern As String = ""
        If String.IsNullOrEmpty(txtResult) Then
            Return "ERROR:  No response was received from the Exchange server: '" & autoDiscoverHostOrURL & "'"
        ElseIf txtResult.StartsWith("ERROR") Then
            Return txtResult
        Else
            Dim displayName As String = Common.GetStringProp(systemMailboxEntry, "DisplayName", vbCr)
            Dim SysMbxLeg As String = Common.GetStringProp(systemMailboxEntry, "legacyExchangeDN", vbCr)
            Dim SysMbxMail As String = Common.GetStringProp(systemMailboxEntry, "mail", vbCr)
            ' This is the text after the first "@" of the entry's mail attribute, or the whole
            ' value when there is no "@". It becomes the domain in every guid@domain replacement
            ' below.
            Dim SysMbxDomain As String = SysMbxMail.Substring(SysMbxMail.IndexOf("@") + 1)
            ' Each replacement uses a variable-length lookbehind, which .NET supports, so only the
            ' text after a matching element inside <User> changes. Singleline lets .*? cross line
            ' breaks, and IsMatch guards each Replace.
            If Regex.IsMatch(txtResult, "(?<=<user>.*?<displayname>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                txtResult = Regex.Replace(txtResult, "(?<=<user>.*?<displayname>)(?<val>[^<]+)", displayName, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
            If Regex.IsMatch(txtResult, "(?<=<user>.*?<legacydn>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                txtResult = Regex.Replace(txtResult, "(?<=<user>.*?<legacydn>)(?<val>[^<]+)", SysMbxLeg, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
            If Regex.IsMatch(txtResult, "(?<=<user>.*?<autodiscoversmtpaddress>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                txtResult = Regex.Replace(txtResult, "(?<=<user>.*?<autodiscoversmtpaddress>)(?<val>[^<]+)", SysMbxMail, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Else
                ' When the response has no AutoDiscoverSMTPAddress, one is inserted right after
                ' </LegacyDN>. The lazy .*?< takes only the gap and the next "<", which the
                ' replacement puts back. For example, "</LegacyDN>\n<Deployment" becomes
                ' "</LegacyDN><AutoDiscoverSMTPAddress>mail</AutoDiscoverSMTPAddress><Deployment".
                txtResult = Regex.Replace(txtResult, "(?<=<user>.*?</legacydn>).*?<", "<AutoDiscoverSMTPAddress>" & SysMbxMail & "</AutoDiscoverSMTPAddress><", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
            ' New Guid needs exactly 16 bytes, so the entry must carry a full msExchMailboxGuid.
            ' CreateEllerixSystemMailbox makes sure of that before committing.
            Dim mbxguid As String = New System.Guid(Common.GetBinaryProp(systemMailboxEntry, "msExchMailboxGuid", True)).ToString
            ' In the MAPI/HTTP form, each mailstore and address-book URL ends, after its first
            ' "=", in a run of hex digits and dashes followed by "@domain". That part becomes
            ' mbxguid@SysMbxDomain, and URLs without that shape are left as they are.
            If AutoDiscoverUtils.ExchangeSupportsMapiHttp(txtResult) Then
                'UPIT and UPET
                If Regex.IsMatch(txtResult, "(?<=<protocol.+?type=.mapihttp..+?<mailstore>.*?<internalurl>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                    txtResult = Regex.Replace(txtResult, "(?<=<protocol.+?type=.mapihttp..+?<mailstore>.*?<internalurl>[^=]+=)[a-f0-9-]+@[^<]+", mbxguid & "@" & SysMbxDomain, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                End If
                If Regex.IsMatch(txtResult, "(?<=<protocol.+?type=.mapihttp..+?<mailstore>.*?<externalurl>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                    txtResult = Regex.Replace(txtResult, "(?<=<protocol.+?type=.mapihttp..+?<mailstore>.*?<externalurl>[^=]+=)[a-f0-9-]+@[^<]+", mbxguid & "@" & SysMbxDomain, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                End If
                'UPIA and UPEA
                If Regex.IsMatch(txtResult, "(?<=<protocol.+?type=.mapihttp..+?<addressbook>.*?<internalurl>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                    txtResult = Regex.Replace(txtResult, "(?<=<protocol.+?type=.mapihttp..+?<addressbook>.*?<internalurl>[^=]+=)[a-f0-9-]+@[^<]+", mbxguid & "@" & SysMbxDomain, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                End If
                If Regex.IsMatch(txtResult, "(?<=<protocol.+?type=.mapihttp..+?<addressbook>.*?<externalurl>)(?<val>[^<]+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                    txtResult = Regex.Replace(txtResult, "(?<=<protocol.+?type=.mapihttp..+?<addressbook>.*?<externalurl>[^=]+=)[a-f0-9-]+@[^<]+", mbxguid & "@" & SysMbxDomain, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                End If
            Else
                'EXCH
                pattern = "(?<=<protocol>.*?<type>.*?exch.*?<server>)[^< ]+"
                ' In the older form, the Server of the EXCH protocol block becomes
                ' mbxguid@SysMbxDomain. [^< ]+ stops at a space or at the closing tag.
                If Regex.IsMatch(txtResult, pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                    txtResult = Regex.Replace(txtResult, pattern, mbxguid & "@" & SysMbxDomain, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                End If
                Dim UExprUrl As New Uri(If(autoDiscoverHostOrURL.StartsWith("http", StringComparison.OrdinalIgnoreCase), autoDiscoverHostOrURL, "https://" & autoDiscoverHostOrURL))
                pattern = "(?<=<protocol>.*?<type>.*?expr.*?<server>)[^< ]+"
                If Regex.IsMatch(txtResult, pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                    txtResult = Regex.Replace(txtResult, pattern, UExprUrl.Host, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                End If
                ' ServerDN and MdbDN keep their prefixes; only the text after servers/cn= is
                ' replaced. For ServerDN that runs up to "<", and for MdbDN up to the next "/".
                pattern = "(?<=<protocol>.*?<serverdn>.+?servers/cn=)[^<]+"
                If Regex.IsMatch(txtResult, pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                    txtResult = Regex.Replace(txtResult, pattern, mbxguid & "@" & SysMbxDomain, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                End If
                pattern = "(?<=<protocol>.*?<mdbdn>.+?servers/cn=)[^/]+"
                If Regex.IsMatch(txtResult, pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline) Then
                    txtResult = Regex.Replace(txtResult, pattern, mbxguid & "@" & SysMbxDomain, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                End If
            End If
            Return txtResult
        End If
    End Function

    ''' <summary>
    ''' Returns the alias with each disallowed character, and a leading or trailing period, replaced
    ''' by defaultChar. Over 64 characters it returns Nothing and sets onError. The +? quantifier is
    ''' lazy, so each bad character is replaced on its own, and a one-character defaultChar keeps
    ''' the length. Latin-1 characters ¡ to ÿ are allowed. For example, "a b..c." gives "aab..ca":
    ''' the space and the final period are replaced, while the inner dots stay.
    ''' </summary>
    Public Shared Function CleanMailAlias(inputStr As String, Optional ByRef onError As String = Nothing, Optional defaultChar As String = "a") As String
        '8.3 	               Representing Your Account
        'For the Exchange environment and for RFC 821 / 822 compliance, a user’s proxyAddresses and mailNickname must be set using valid alphanumeric strings. A valid character can be one of:
        'A-Z a-Z 0-9 ! # $ % & ‘ * + - . / = ? ^ _ ` { | } ~
        'leading or trailing period (.) is also not allowed
        If inputStr.Length > 64 Then
            onError = "Mail Alias is more than 64 characters"
            Return Nothing
        End If

        Const invalidsMatch As String = "(?:(?:[^A-Za-z_0-9!#$%&'*+.\-/=?^_`{|}~¡-ÿ])+?)|^\.|\.$"

        Return Regex.Replace(inputStr, invalidsMatch, defaultChar, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    End Function

    ''' <summary>
    ''' Renders every property of an entry as text, with names upper-cased and sorted and each one
    ''' introduced by a blank line. A property whose read throws prints "&lt;unable to get
    ''' value&gt;" instead of ending the dump.
    ''' </summary>
    Public Shared Function DirPropsToString(DE As DirectoryEntry) As String
        Dim sb As New System.Text.StringBuilder

        Try
            ' Refreshing loads the attribute set into the cache before the names are enumerated. A
            ' failure is ignored, and whatever is already cached gets printed.
            DE.RefreshCache()
        Catch ex As Exception

        End Try

        Dim PropList As New List(Of String)
        For Each propName As String In DE.Properties.PropertyNames
            PropList.Add(propName.ToUpper)
        Next
        ' Added even when absent, so the dump always shows whether proxy addresses are set; a
        ' missing one prints as "<not set>".
        If Not PropList.Contains("PROXYADDRESSES") Then
            PropList.Add("PROXYADDRESSES")
        End If
        PropList.Sort()

        For Each propName As String In PropList
            Try
                Dim propValue As Object
                propValue = Common.GetProp(DE, propName, False)
                If propValue Is Nothing Then
                    sb.AppendLine().AppendLine().Append(propName & ": " & "<not set>")
                ElseIf TypeOf propValue Is Array Then 'multiple value attributes come back as an array
                    If CType(propValue, Array).Length = 1 Then  'can be as simple as one element in the array
                        sb.AppendLine().AppendLine().Append(propName & ": ")
                        If TypeOf propValue(0) Is System.DateTime Then
                            Try
                                sb.Append(CDate(propValue(0)).ToString("f"))
                            Catch ex As Exception
                                sb.Append("<property type, " & TypeName(propValue(0)) & ", not representable as string>")
                            End Try
                        ElseIf TypeOf propValue(0) Is ValueType Then
                            Try
                                sb.AppendLine().Append(StrDup(propName.Length, " ") & ": " & propValue(0).ToString)
                            Catch ex As Exception
                                sb.AppendLine().Append(StrDup(propName.Length, " ") & ": " & "<property type, " & TypeName(propValue(0)) & ", is not representable as string")
                            End Try
                        ElseIf TypeOf propValue(0) Is String Then
                            Try
                                sb.Append(propValue(0))
                            Catch ex As Exception
                                sb.Append("<property type, " & TypeName(propValue(0)) & ", not representable as string>")
                            End Try
                        ElseIf TypeOf propValue(0) Is Integer OrElse TypeOf propValue(0) Is Long OrElse TypeOf propValue(0) Is Single OrElse TypeOf propValue(0) Is Double OrElse TypeOf propValue(0) Is Int16 OrElse TypeOf propValue(0) Is UInt32 OrElse TypeOf propValue(0) Is UInt64 OrElse TypeOf propValue(0) Is UInt16 OrElse TypeOf propValue(0) Is Byte OrElse TypeOf propValue(0) Is SByte Then
                            Try
                                sb.Append(propValue(0).ToString)
                            Catch ex As Exception
                                sb.Append("<property type, " & TypeName(propValue(0)) & ", not representable as string>")
                            End Try
                        ElseIf propValue(0) Is Nothing Then
                            sb.Append("<not set>")
                        Else
                            sb.Append("<property type, " & TypeName(propValue(0)) & ", not representable as string>")
                        End If
                    ElseIf CType(propValue, Array).Length = 0 Then 'hopefully this never happens, but just in case...
                        sb.Append("<not set>")
                    Else 'multiple distinct values, so print each on a new line
                        ' Each value of a multi-valued property goes on its own line, indented to
                        ' the width of the name. Binary values arrive here as byte arrays, and
                        ' each byte prints as two hex digits and a comma on one line. For example,
                        ' bytes 10 and 255 give "0A,FF,".
                        sb.AppendLine().AppendLine().Append(propName & ":...")
                        For Each object1 As Object In CType(propValue, IEnumerable)
                            If TypeOf object1 Is System.DateTime Then
                                Try
                                    sb.Append(CDate(object1).ToString("f"))
                                Catch ex As Exception
                                    sb.Append("<property type, " & TypeName(object1) & ", not representable as string>")
                                End Try
                            ElseIf TypeOf object1 Is Byte Then
                                ' Tested before ValueType, which would also match a Byte and print
                                ' it in decimal on its own line.
                                sb.Append(CByte(object1).ToString("X2") & ",")
                            ElseIf TypeOf object1 Is ValueType Then
                                Try
                                    sb.AppendLine().Append(StrDup(propName.Length, " ") & ": " & object1.ToString)
                                Catch ex As Exception
                                    sb.AppendLine().Append(StrDup(propName.Length, " ") & ": " & "<property type, " & TypeName(object1) & ", not representable as string")
                                End Try
                            ElseIf TypeOf object1 Is String Then
                                Try
                                    sb.AppendLine().Append(StrDup(propName.Length, " ") & ": " & object1)
                                Catch ex As Exception
                                    sb.Append("<property type, " & TypeName(object1) & ", not representable as string>")
                                End Try
                            ElseIf TypeOf object1 Is Integer OrElse TypeOf object1 Is Long OrElse TypeOf object1 Is Single OrElse TypeOf object1 Is Double OrElse TypeOf object1 Is Int16 OrElse TypeOf object1 Is UInt32 OrElse TypeOf object1 Is UInt64 OrElse TypeOf object1 Is UInt16 Then
                                Try
                                    sb.AppendLine().Append(StrDup(propName.Length, " ") & ": " & object1.ToString)
                                Catch ex As Exception
                                    sb.Append("<property type, " & TypeName(object1) & ", not representable as string>")
                                End Try
                            ElseIf object1 Is Nothing Then
                                sb.Append("<not set>")
                            Else
                                Try
                                    sb.AppendLine().Append(StrDup(propName.Length, " ") & ": " & "<property type not representable as string>")
                                Catch ex As Exception
                                    sb.Append("<property type, " & TypeName(object1) & ", not representable as string>")
                                End Try
                            End If
                        Next
                    End If
                Else 'Not TypeOf propValue Is Array
                    sb.AppendLine().AppendLine().Append(propName & ": ")
                    If TypeOf propValue Is Date Then
                        Try
                            sb.Append(CDate(propValue).ToString("f"))
                        Catch ex As Exception
                            sb.Append("<property type, " & TypeName(propValue) & ", not representable as string>")
                        End Try
                    ElseIf TypeOf propValue Is ValueType Then
                        Try
                            sb.Append(": " & propValue.ToString)
                        Catch ex As Exception
                            sb.Append("<property type, " & TypeName(propValue) & ", not representable as string")
                        End Try
                    ElseIf TypeOf propValue Is String Then
                        sb.Append(propValue)
                    ElseIf TypeOf propValue Is Integer OrElse TypeOf propValue Is Long OrElse TypeOf propValue Is Single OrElse TypeOf propValue Is Double OrElse TypeOf propValue Is Int16 OrElse TypeOf propValue Is UInt32 OrElse TypeOf propValue Is UInt64 OrElse TypeOf propValue Is UInt16 OrElse TypeOf propValue Is Byte OrElse TypeOf propValue Is SByte Then
                        Try
                            sb.Append(propValue.ToString)
                        Catch ex As Exception
                            sb.Append("<property type, " & TypeName(propValue) & ", not representable as string>")
                        End Try
                    ElseIf propValue Is Nothing Then
                        sb.Append("<not set>")
                    Else
                        Try
                            sb.Append("<property type not representable as string>")
                        Catch ex As Exception
                            sb.Append("<property type, " & TypeName(propValue) & ", not representable as string>")
                        End Try
                    End If
                End If
            Catch ex As Exception
                sb.AppendLine().AppendLine().Append(propName & ": <unable to get value>")
            End Try
        Next propName
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Compares only the last objectClass value of a search result. For top, person,
    ''' organizationalPerson, user it tests "user". IgnoreCase uses the current culture's
    ''' case-insensitive comparison. The result must have loaded objectclass, since an empty
    ''' collection makes the Count - 1 index fail.
    ''' </summary>
    Public Shared Function ObjectBelongsToThisClass(SR As SearchResult, objectClassName As String, Optional IgnoreCase As Boolean = True) As Boolean
        If SR Is Nothing Then Throw New ArgumentNullException("SR")
        If String.IsNullOrEmpty(objectClassName) Then Throw New ArgumentNullException("objectClassName")
        Dim tmpstr As String = SR.Properties("objectclass")(SR.Properties("objectclass").Count - 1)
        If (IgnoreCase AndAlso tmpstr.Equals(objectClassName, StringComparison.CurrentCultureIgnoreCase)) OrElse
           (Not IgnoreCase AndAlso tmpstr.Equals(objectClassName)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Result of the two Outlook Anywhere settings methods. AuthenticationType holds an
    ''' IISAuthenticationMode name such as "Ntlm", ProxyServer holds the single host name, and
    ''' PrincipalName holds the provider's certificate principal name or an empty string.
    ''' </summary>
    Public Class OutlookAnywhereSettings
        ''' <summary>The proxy server name to be set in the OutlookConnectionProperty; this is Internal/ExternalHostName setting</summary>
        Public ProxyServer As String
        ''' <summary>Specifies the value of mail domain for external URL and the FDQN of the Exchange server for internal URL. This value is used for mutual authentication, which is a security feature that is used to communicate properly to the server when the client host name is spoofed.</summary>
        Public PrincipalName As String
        ''' <summary>The proxy server authentication/security setting</summary>
        Public AuthenticationType As String

        ''' <summary>
        ''' Thrown when servers disagree on the host name. Names lists the distinct names, where an
        ''' empty string stands for servers that had none, and NullNameCount gives how many servers
        ''' had none.
        ''' </summary>
        <Serializable>
        Public Class MultipleNamesException
            Inherits System.Exception
            ''' <summary>The list of collected host names</summary>
            Public Names() As String
            ''' <summary>The number of null host name entries (i.e. their Internal/ExternalHostName was null)</summary>
            Public NullNameCount As Integer

            Sub New(names As String(), Optional NullCount As Integer = 0)
                Me.New(names, Nothing, NullCount)
            End Sub

            Sub New(names As String(), innerException As Exception, Optional NullCount As Integer = 0)
                MyBase.New("Multiple names were found.  See the 'Names' field of this class for the list of names.", innerException)
                Me.Names = names
                Me.NullNameCount = NullCount
            End Sub

            Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
            End Sub
        End Class

        ''' <summary>The authentication methods supported for Outlook Anywhere.</summary>
        <Flags> Public Enum IISAuthenticationMode As Integer
            ''' <summary>An unknown/unset authentication method.</summary>
            Unknown = 0
            ''' <summary>
            ''' Flag values combine with Or, so a server reporting 3 has both Basic and Ntlm. The
            ''' internal settings method orders its candidates by these numeric values, largest
            ''' first.
            ''' </summary>
            Basic = &H1
            Ntlm = &H2
            Negotiate = &H2000
        End Enum
    End Class

    ''' <summary>
    ''' Filled only through its Friend fields by SystemMailboxDetailsFromDatabase, and the Friend
    ''' constructor blocks creation outside the assembly. When IsOffice365 skips the mailbox search,
    ''' the mailbox GUID and legacy DN keep their defaults while the server fields are still filled.
    ''' </summary>
    Public Class SystemMailboxDetails
        Friend Sub New()
        End Sub
        Friend _Lasterror As Exception = Nothing
        Public ReadOnly Property Lasterror As Exception
            Get
                Return _Lasterror
            End Get
        End Property
        Public ReadOnly Property HadError As Boolean
            Get
                If _Lasterror Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property
        Friend _systemMailboxGuid As Guid
        ''' <summary>
        ''' The property has no As clause, so it is typed Object and returns the Guid boxed.
        ''' </summary>
        Public ReadOnly Property SystemMailboxGuid
            Get
                Return _systemMailboxGuid
            End Get
        End Property
        Friend _systemMailboxLegDn As String
        Public ReadOnly Property SystemMailboxLegDn As String
            Get
                Return _systemMailboxLegDn
            End Get
        End Property
        ''' <summary>
        ''' Empty unless the server had an msExchServerSite value in the version 8, 14 or 15 branch.
        ''' </summary>
        Friend _systemMailboxServerSite As String = ""
        Public ReadOnly Property SystemMailboxServerSite As String
            Get
                Return _systemMailboxServerSite
            End Get
        End Property
        ''' <summary>
        ''' Nothing unless a version branch in SystemMailboxDetailsFromDatabase fills it.
        ''' </summary>
        Friend _systemMailboxServers() As String
        Public ReadOnly Property SystemMailboxServers() As String()
            Get
                Return _systemMailboxServers
            End Get
        End Property
        Friend _systemMailboxServerLegDN As String
        Public ReadOnly Property SystemMailboxServerLegDN As String
            Get
                Return _systemMailboxServerLegDN
            End Get
        End Property
        Friend _systemMailboxServerDistinguishedName As String
        Public ReadOnly Property SystemMailboxServerDistinguishedName As String
            Get
                Return _systemMailboxServerDistinguishedName
            End Get
        End Property
        Friend _systemMailboxDatabaseDistinguishedName As String
        Public ReadOnly Property SystemMailboxDatabaseDistinguishedName As String
            Get
                Return _systemMailboxDatabaseDistinguishedName
            End Get
        End Property
        Friend _systemMailboxServer As DirectoryEntry
        Public ReadOnly Property SystemMailboxServer As DirectoryEntry
            Get
                Return _systemMailboxServer
            End Get
        End Property
        ''' <summary>
        ''' SystemMailboxDetailsFromDatabase does not set this property or the two that follow,
        ''' which keep their values until a caller sets them.
        ''' </summary>
        Friend _exchangeProxyServerForOutlookAnywhere As String
        Public Property ExchangeProxyServerForOutlookAnywhere As String
            Get
                Return _exchangeProxyServerForOutlookAnywhere
            End Get
            Set(ByVal value As String)
                _exchangeProxyServerForOutlookAnywhere = value
            End Set
        End Property
        Friend _exchangeProxyServerAuthType As String
        Public Property ExchangeProxyServerAuthType As String
            Get
                Return _exchangeProxyServerAuthType
            End Get
            Set(ByVal value As String)
                _exchangeProxyServerAuthType = value
            End Set
        End Property
        Friend _sansFromCert As Object
        Public Property SANsFromCert As Object
            Get
                Return _sansFromCert
            End Get
            Set(ByVal value As Object)
                _sansFromCert = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The values are raw userAccountControl numbers written by CreateAccount. Disable (546) is
    ''' Enable (544) plus 2.
    ''' </summary>
    Public Enum UserStatus As Integer
        None = 0
        Enable = 544
        Disable = 546
    End Enum

    ''' <summary>
    ''' HRESULT values compared against DirectoryServicesCOMException.ErrorCode. The hex literals
    ''' are negative Integers, which matches the signed ErrorCode property.
    ''' </summary>
    Public Enum ErrorCode As Integer
        'See: https://docs.microsoft.com/en-us/windows/desktop/ADSI/single-error-codes-returned-by-directory-services

        None = 0
        ObjectAlreadyExist = &H80071392
        GroupTypeNotAllowed = &H8007001F
        ServerIsNotOperational = &H8007203A
        LogOnFailedUnknownUserNameOrBadPassword = &H8007052E
        AnOperationErrorOccur = &H80072020
        NoSuchObjectOnServer = &H80072030
        ConstraintViolationOccur = &H8007202F
        ServerIsUnwillingToProcessRequest = &H80072035
        GeneralAccessDeniedError = &H80070005
        DeviceAttachedIsNotWorking = &H8007001F
        ReferralWasReturnedFromServer = &H8007202B

    End Enum

    ''' <summary>
    ''' The values equal the release year, so a member can be passed where
    ''' CreateEllerixSystemMailbox expects a version number such as 2016.
    ''' </summary>
    Public Enum ModernExchangeVersions As Integer
        Ex2013 = 2013
        Ex2016 = 2016
        Ex2019 = 2019
    End Enum

End Class
