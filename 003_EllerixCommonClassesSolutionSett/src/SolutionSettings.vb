' Stores per-product, per-workstation settings as Active Directory objects under a root container
' below the Exchange organization object, and publishes Client Access server and array records
' into that tree. The SolutionSettings constructor binds or creates the root container and may
' move that binding to a domain controller in the site recorded on an earlier run. Products,
' ThisHost, CASContainer and Configs then open or create child containers on demand, each wrapped
' in a DirObjectBase subclass. Each object's key/value pairs are kept as 'name≥value' strings in
' its multi-valued url attribute, and SettingsManager reads and rewrites them as a whole. Each
' child records its .NET type name in extensionName, so Children, GetChildObject and the entry
' constructor can rebuild the right class from a raw DirectoryEntry.
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Net
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports Ellerix.CommonClasses.LDAP

''' <summary>
''' Binds the Ellerix container under the Exchange organization and exposes the product, workstation
''' and CAS settings kept below it. Settings are stored as pairs in each object's "url" attribute.
''' </summary>
Public Class SolutionSettings
	Implements IDisposable
#Region " Shared functions "
	Private _ExchangeConfigLocation As String = String.Empty
	''' <summary>
	''' Wrapper around the root container entry. It is set once by the constructor and disposed by
	''' Dispose(Boolean), and every product lookup starts from its _thisEntry.
	''' </summary>
	Private _ellerixContainer As Container = Nothing

	''' <summary>
	''' Multi-valued attribute that holds each object's settings, one string per pair. GetSettings,
	''' SaveSettings and SettingsManager all use it.
	''' </summary>
	Private Const StorageProperty As String = "url"
	''' <summary>
	''' Separator between name and value inside each stored string, e.g. 'fqdn≥cas1.example.com'. A
	''' value that itself contains this character is skipped when it is read back, so it cannot
	''' round-trip.
	''' </summary>
	Private Const propDelim As String = "≥"

	''' <summary>
	''' Created on first use of Products and reused afterwards, so its product cache lives as long
	''' as this instance.
	''' </summary>
	Private _products As ProductsCollection

	''' <summary>
	''' These are bit flags, so one stored value can combine several modes.
	''' IISHighestSupportedAuthMode picks the largest single flag that is present.
	''' </summary>
	<Flags()>
	Public Enum IISAuthenticationMode
		Unknown = 0
		Basic = 1
		Ntlm = 2
		Negotiate = 8192
	End Enum

	''' <summary>
	''' Returns True only when bit 0 of msExchRpcHttpFlags is set on the server's RPC virtual
	''' directory; e.g. flags 3 gives True and flags 2 gives False. Any other server class, or a
	''' missing protocol, HTTP or RPC child, gives False, because Return Nothing in a Boolean
	''' function returns False.
	''' </summary>
	Public Shared Function SSLOffloading(CAS As DirectoryEntry) As Boolean
		If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
			Return False
		End If

		' Walks server, then protocolCfgSharedServer, then msExchProtocolCfgHTTPContainer, then
		' the RPC virtual directory, taking the first child of each class. The next three
		' functions repeat the same walk.
		Dim proto = CAS.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("protocolCfgSharedServer", StringComparison.OrdinalIgnoreCase))
		If proto Is Nothing Then Return Nothing
		Dim httpCntr = proto.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchProtocolCfgHTTPContainer", StringComparison.OrdinalIgnoreCase))
		If httpCntr Is Nothing Then Return Nothing
		' The metabase path is lowercased and matched with Like against '*w3svc/1/root/rpc'. Only
		' the RPC directory of IIS site 1 matches, whatever its casing and whatever text comes
		' before it.
		Dim rpcDe = httpCntr.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory", StringComparison.OrdinalIgnoreCase) AndAlso Common.GetStringProp(__, "msExchMetabasePath", ControlChars.Cr).ToLower Like "*w3svc/1/root/rpc")
		If rpcDe IsNot Nothing Then
			Dim flags As Integer = Common.GetInt32Prop(rpcDe, "msExchRpcHttpFlags")
			If flags And 1 Then Return True ' NOTE: See "RpcHttpFlags" in https://msdn.microsoft.com/en-us/library/ms526216(EXCHG.10).aspx
		End If
		Return False
	End Function

	''' <summary>
	''' Builds a Uri from msExchInternalHostName on the same RPC virtual directory, and returns
	''' Nothing when the walk fails. If the stored text is empty or not an absolute URI, the Uri
	''' constructor throws and the exception reaches the caller.
	''' </summary>
	Public Shared Function Exchange2013InternalRpcUrl(CAS As DirectoryEntry) As Uri
		If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
			Return Nothing
		End If

		Dim proto = CAS.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("protocolCfgSharedServer", StringComparison.OrdinalIgnoreCase))
		If proto Is Nothing Then Return Nothing
		Dim httpCntr = proto.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchProtocolCfgHTTPContainer", StringComparison.OrdinalIgnoreCase))
		If httpCntr Is Nothing Then Return Nothing
		Dim rpcDe = httpCntr.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory", StringComparison.OrdinalIgnoreCase) AndAlso Common.GetStringProp(__, "msExchMetabasePath", ControlChars.Cr).ToLower Like "*w3svc/1/root/rpc")
		If rpcDe IsNot Nothing Then
			Return New Uri(Common.GetStringProp(rpcDe, "msExchInternalHostName", ControlChars.Cr))
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Reads msExchInternalAuthenticationMethods and returns the highest single flag it contains.
	''' When the walk fails the function returns Nothing, which converts to Unknown (0).
	''' </summary>
	Public Shared Function IISHighestSupportedAuthMode(CAS As DirectoryEntry) As IISAuthenticationMode
		If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
			Return IISAuthenticationMode.Unknown
		End If

		Dim proto = CAS.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("protocolCfgSharedServer", StringComparison.OrdinalIgnoreCase))
		If proto Is Nothing Then Return Nothing
		Dim httpCntr = proto.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchProtocolCfgHTTPContainer", StringComparison.OrdinalIgnoreCase))
		If httpCntr Is Nothing Then Return Nothing
		Dim rpcDe = httpCntr.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory", StringComparison.OrdinalIgnoreCase) AndAlso Common.GetStringProp(__, "msExchMetabasePath", ControlChars.Cr).ToLower Like "*w3svc/1/root/rpc")
		If rpcDe IsNot Nothing Then
			Dim flags As Integer = Common.GetInt32Prop(rpcDe, "msExchInternalAuthenticationMethods")
			' Sorting the enum values and then reversing them gives [Negotiate, Ntlm, Basic,
			' Unknown], and the first value whose bits are all present wins. For flags 8194 the
			' test against 8192 succeeds first, so the result is Negotiate; flags 1 falls through
			' to Basic. Unknown (0) always passes, so the loop returns for any flags value.
			Dim vals = DirectCast([Enum].GetValues(GetType(IISAuthenticationMode)), IISAuthenticationMode())
			Array.Sort(vals)
			Array.Reverse(vals)
			For Each val As IISAuthenticationMode In vals
				If (flags And val) = val Then
					Return val
				End If
			Next
		End If
		Return IISAuthenticationMode.Unknown
	End Function

	''' <summary>
	''' Returns the raw msExchInternalAuthenticationMethods value cast to the enum, so the result
	''' can hold several flags at once. For example, 3 is Basic Or Ntlm, whereas
	''' IISHighestSupportedAuthMode would return only Ntlm.
	''' </summary>
	Public Shared Function IISAuthMode(CAS As DirectoryEntry) As IISAuthenticationMode
		If Not CAS.SchemaClassName.Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) Then
			Return IISAuthenticationMode.Unknown
		End If

		Dim proto = CAS.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("protocolCfgSharedServer", StringComparison.OrdinalIgnoreCase))
		If proto Is Nothing Then Return Nothing
		Dim httpCntr = proto.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchProtocolCfgHTTPContainer", StringComparison.OrdinalIgnoreCase))
		If httpCntr Is Nothing Then Return Nothing
		Dim rpcDe = httpCntr.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchRpcHttpVirtualDirectory", StringComparison.OrdinalIgnoreCase) AndAlso Common.GetStringProp(__, "msExchMetabasePath", ControlChars.Cr).ToLower Like "*w3svc/1/root/rpc")
		If rpcDe IsNot Nothing Then
			Return CType(Common.GetInt32Prop(rpcDe, "msExchInternalAuthenticationMethods"), IISAuthenticationMode)
		End If
		Return IISAuthenticationMode.Unknown
	End Function

#End Region

	Public ReadOnly Property EllerixContainer As Container
		Get
			Return _ellerixContainer
		End Get
	End Property

	''' <summary>
	''' Binds RootDSE on the given domain controller and port, using the credentials as
	''' 'Domain\UserName', then hands the entry to the entry constructor. For example,
	''' 'dc1.example.com' and 389 give the server string 'dc1.example.com:389'.
	''' </summary>
	Public Sub New(DomainController As String, port As Integer, UserName As String, Domain As String, Passsword As String)
		Me.New(Common.GetDirectoryEntry(DomainController & ":" & port, Domain & "\" & UserName, Passsword, "/RootDSE"))
	End Sub

	''' <summary>
	''' Finds the organization object under the Exchange services container and opens or creates the
	''' root container beneath it. It then uses the site hints stored on that container to move the
	''' binding to a domain controller in the preferred site. defaultNamingContext, serverName and
	''' dnsHostName are read from a RootDSE clone of dcEntry.
	''' </summary>
	Public Sub New(dcEntry As DirectoryEntry)
		Dim ConfigEntry = Common.GetConfigContainer(dcEntry, "cn=Microsoft Exchange,cn=Services")

		'// Search for the org object
		For Each CfgNode As DirectoryEntry In ConfigEntry.Children
			If CfgNode.SchemaClassName.Equals("msExchOrganizationContainer", StringComparison.OrdinalIgnoreCase) Then
				' Once the organization object is found, the Services entry is released. If none
				' is found, ConfigEntry stays the Services container and the Ellerix container is
				' created there.
				ConfigEntry.Dispose()
				ConfigEntry = CfgNode
				Exit For
			End If
		Next

		Dim objRef As DirectoryEntry = Nothing

		'// Check for the container
		If TestForObject(ConfigEntry, "CN=Ellerix") Then
			objRef = ConfigEntry.Children.Find("CN=Ellerix")
		Else
			objRef = ConfigEntry.Children.Add("CN=Ellerix", "Container")
			Common.SetProp(objRef, "adminDescription", "This object supports the Ellerix migration solutions and should not be removed", False)
			Common.SetProp(objRef, "displayName", "Ellerix", True)
		End If

		' Wrapping hands ownership of objRef to the root wrapper, which disposes it later. The
		' DirObjectBase entry constructor marks the wrapper as root because its parent is the
		' organization object.
		_ellerixContainer = DirObjectBase.FromDirEntry(Of Container)(objRef)

		Using dcEntryClone = Common.CloneDirEntry(dcEntry, "RootDSE", "")
			' Both hints are keyed by the domain's defaultNamingContext, e.g.
			' 'LastSiteConnection@DC=example,DC=com', so one root container can hold separate
			' hints for several domains.
			Dim lastSiteName = _ellerixContainer.Settings.Value("LastSiteConnection@" & Common.GetStringProp(dcEntryClone, "defaultNamingContext", ControlChars.Cr))
			' serverName on RootDSE is the DN of the bound DC's server object, e.g.
			' 'CN=DC1,CN=Servers,CN=Paris,CN=Sites,CN=Configuration,...'; the site test below
			' compares its tail.
			Dim casServerDN = Common.GetStringProp(dcEntryClone, "serverName", ControlChars.Cr)

			' In this constructor LastSiteConnection is written only when it is empty (see the
			' Else branch). The first site seen stays the preferred one, and later runs from
			' another site rebind the Ellerix container to a DC in that site.
			If Not String.IsNullOrEmpty(lastSiteName) Then
				'// Skip when the current server already belongs to the last site
				If Not casServerDN.EndsWith("cn=servers," & lastSiteName, StringComparison.OrdinalIgnoreCase) Then

					' When a DC hint exists, that DC is tried first and only on failure the other
					' servers of the site are tried. Without a hint, every server listed under the
					' site's Servers container is tried in turn.
					Dim lastDC = _ellerixContainer.Settings.Value("LastDCHint@" & Common.GetStringProp(dcEntryClone, "defaultNamingContext", ControlChars.Cr))

					If Not String.IsNullOrEmpty(lastDC) Then
						Dim origPath = _ellerixContainer._thisEntry.Path
						Dim newPath = origPath

						newPath = Regex.Replace(newPath, "://[^/]+/", "://" & lastDC & "/")
						_ellerixContainer._thisEntry.Path = newPath

						Try
							' RefreshCache forces a bind to the new host, so an unreachable DC
							' shows up here as an exception rather than on a later read.
							_ellerixContainer._thisEntry.RefreshCache()
						Catch ex As Exception
							'// Restore the Original path
							_ellerixContainer._thisEntry.Path = origPath

							'// We cannot connect to this DC.  We should try other DCs this site
							Using clonedEntry = Common.CloneDirEntry(_ellerixContainer._thisEntry, "cn=servers," & lastSiteName, "")
								' Each child of cn=servers,<site> is read for dnsHostName and
								' bound in turn. The first one that binds is saved as the new DC
								' hint and ends the loop. If none binds, the path stays at
								' origPath, the DC the container was first bound through.
								For Each siteDCEntry As DirectoryEntry In clonedEntry.Children
									Using siteDCEntry
										Dim dcName = Common.GetStringProp(siteDCEntry, "dnsHostName", ControlChars.Cr)

										' The hinted DC has already failed above, so it is skipped
										' here.
										If dcName.Equals(lastDC, StringComparison.OrdinalIgnoreCase) Then
											Continue For
										End If

										'// We have a domain controller in the site, let's try do a binding and see if we get anything
										newPath = Regex.Replace(newPath, "://[^/]+/", "://" & Common.GetStringProp(siteDCEntry, "dnsHostName", ControlChars.Cr) & "/")
										_ellerixContainer._thisEntry.Path = newPath

										Try
											_ellerixContainer._thisEntry.RefreshCache()
											' The hint is written through the root container's own
											' settings, which are now read and written through the
											' newly bound DC.
											_ellerixContainer.Settings("LastDCHint@" & Common.GetProp(dcEntryClone, "defaultNamingContext", False)) = Common.GetStringProp(siteDCEntry, "dnsHostName", ControlChars.Cr)
											Exit For
										Catch ex1 As Exception
											'// Restore the Original path
											_ellerixContainer._thisEntry.Path = origPath
										End Try
									End Using
								Next
							End Using
						End Try
					Else
						'// We don't have any hint on what DC to try.  Search for any DC in the site?
						Dim origPath = _ellerixContainer._thisEntry.Path
						Dim newPath = origPath

						' Same probe as the fallback above, but with no hinted DC to skip: the
						' first server in the site that binds becomes the DC hint.
						Using clonedEntry = Common.CloneDirEntry(_ellerixContainer._thisEntry, "cn=servers," & lastSiteName, "")
							For Each siteDCEntry As DirectoryEntry In clonedEntry.Children
								Using siteDCEntry
									'// We have a domain controller in the site, let's try do a binding and see if we get anything
									newPath = Regex.Replace(newPath, "://[^/]+/", "://" & Common.GetStringProp(siteDCEntry, "dnsHostName", ControlChars.Cr) & "/")
									_ellerixContainer._thisEntry.Path = newPath

									Try
										_ellerixContainer._thisEntry.RefreshCache()
										_ellerixContainer.Settings("LastDCHint@" & Common.GetProp(dcEntryClone, "defaultNamingContext", False)) = Common.GetStringProp(siteDCEntry, "dnsHostName", ControlChars.Cr)
										Exit For
									Catch ex1 As Exception
										'// Restore the Original path
										_ellerixContainer._thisEntry.Path = origPath
									End Try
								End Using
							Next
						End Using
					End If
				End If
			Else
				'// Store the DN of the last server we pulled information from.
				Dim defaultNamingContext As String = Common.GetStringProp(dcEntryClone, "defaultNamingContext", ControlChars.Cr)
				' This branch runs only when no site hint exists yet for this domain. It records
				' both the current site and the current DC.
				Dim secondLastName = Common.GetStringProp(dcEntryClone, "serverName", ControlChars.Cr)

				' Keeps the text after ',cn=servers,' (12 characters).
				' 'CN=DC1,CN=Servers,CN=Paris,CN=Sites,...' gives 'CN=Paris,CN=Sites,...'.
				' serverName must contain that marker for the site DN to come out right.
				Dim SiteDN = secondLastName.Substring(secondLastName.IndexOf(",cn=servers,", StringComparison.OrdinalIgnoreCase) + 12)
				_ellerixContainer.Settings.Value("LastSiteConnection@" & defaultNamingContext) = SiteDN
				'// Record the specific DC we used now so that we won't hammer the PDC emulator for things that are readily available on the DC we already found a binding to.
				_ellerixContainer.Settings.Value("LastDCHint@" & defaultNamingContext) = Common.GetStringProp(dcEntryClone, "dnsHostName", ControlChars.Cr)
			End If
		End Using

		'// Properly Close the ConfigEntry object
		ConfigEntry.Close()
		' Only the services or organization entry used for the lookup is released here; the root
		' container's own entry stays with its wrapper.
		ConfigEntry.Dispose()
	End Sub

	''' <summary>
	''' Opens or creates the CN=&lt;ProductName&gt; child of the root container and parses its url
	''' values into a dictionary with trimmed keys and values. A string is kept only when it splits
	''' into exactly two parts, and a repeated key keeps its last value. Keys compare
	''' case-sensitively here, unlike in SettingsManager.
	''' </summary>
	Private Function GetSettings(ByVal ProductName As String) As Dictionary(Of String, String)
		Dim ret As New Dictionary(Of String, String)
		Dim prodEntry As DirectoryEntry = Nothing

		If TestForObject(EllerixContainer._thisEntry, "CN=" & ProductName) Then
			prodEntry = EllerixContainer._thisEntry.Children.Find("CN=" & ProductName)
		Else
			prodEntry = EllerixContainer._thisEntry.Children.Add("CN=" & ProductName, "Container")
			Common.SetProp(prodEntry, "adminDescription", "This object supports the Ellerix migration solutions and should not be removed", False)
			Common.SetProp(prodEntry, "displayName", ProductName, True)
		End If

		If prodEntry.Properties.Contains(StorageProperty) Then
			Dim storedVals As Object = Common.GetProp(prodEntry, StorageProperty, True)
			For Each storedVal As String In storedVals
				If storedVal.Contains(propDelim) Then
					Dim subVal = storedVal.Split(propDelim.ToCharArray)
					If subVal.Length = 2 Then
						If ret.ContainsKey(subVal(0).Trim) Then
							ret.Remove(subVal(0).Trim)
						End If
						ret.Add(subVal(0).Trim, subVal(1).Trim)
					End If
				End If
			Next
		End If

		prodEntry.Close()
		prodEntry.Dispose()
		Return ret
	End Function

	''' <summary>
	''' Counterpart of GetSettings. It opens or creates the product child and replaces its whole url
	''' attribute with one 'key≥value' string per entry, so keys missing from Settings are dropped
	''' from the directory.
	''' </summary>
	Private Sub SaveSettings(ByVal ProductName As String, ByVal Settings As Dictionary(Of String, String))
		Dim prodEntry As DirectoryEntry = Nothing

		If TestForObject(EllerixContainer._thisEntry, "CN=" & ProductName) Then
			prodEntry = EllerixContainer._thisEntry.Children.Find("CN=" & ProductName)
		Else
			prodEntry = EllerixContainer._thisEntry.Children.Add("CN=" & ProductName, "Container")
			Common.SetProp(prodEntry, "adminDescription", "This object supports the Ellerix migration solutions and should not be removed", False)
			Common.SetProp(prodEntry, "displayName", ProductName, True)
		End If

		Dim vals As New List(Of String)
		For Each kvp In Settings
			vals.Add(kvp.Key & propDelim & kvp.Value)
		Next

		Common.SetProp(prodEntry, StorageProperty, vals.ToArray, True)
		prodEntry.Close()
		prodEntry.Dispose()
		vals.Clear()
	End Sub

	''' <summary>
	''' Returns True when Find locates Name under Location. Find throws when the child is absent,
	''' and every exception, including a bind failure, is reported as False.
	''' </summary>
	Private Function TestForObject(ByVal Location As DirectoryEntry, ByVal Name As String) As Boolean
		Try
			Dim TestObj As DirectoryEntry = Location.Children.Find(Name)
			If TestObj IsNot Nothing Then
				TestObj.Dispose()
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Return False
		End Try
	End Function

#Region " Utility "

	''' <summary>
	''' Static helpers for publishing CAS records, probing certificate SANs and reading or writing
	''' registry-backed application settings.
	''' </summary>
	Public Class Utility
		''' <summary>
		''' Probe results keyed by host name, ignoring case. The cache is shared by every caller in
		''' the process and is read and written by GetSANsFromCert.
		''' </summary>
		Private Shared ReadOnly _previousSANs As New Dictionary(Of String, SANinfo)(StringComparer.OrdinalIgnoreCase)
		''' <summary>
		''' Built-in default values by setting name, filled on first use by RegisterDefaults.
		''' </summary>
		Private Shared _default As Dictionary(Of String, Object) = Nothing

		''' <summary>
		''' Rebuilds the CAS records under this host's CASLoadBalancing container. It lists the
		''' Exchange servers of the given version across all sites, creates site and server children
		''' where needed, refreshes their settings and flags stale records as orphaned. For Exchange
		''' 2010 it also publishes client access arrays; for 2013 and later it publishes the SAN
		''' names found on each server's RPC certificate. Any other version throws
		''' NotSupportedException.
		''' </summary>
		Public Shared Function PublishCASsToSolutionsContainer(ByVal exVersion As ExServerVersion, ByVal _config As DirectoryEntry) As Boolean
			Using ss As New SolutionSettings(_config)
				' The product is chosen by the running executable's ProductName version resource,
				' so each tool writes under its own product container.
				Dim prod = ss.Products(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName)
				' From here on _config refers to the entry returned for the configuration
				' container, and that entry is the one disposed before returning.
				_config = Common.GetConfigContainer(_config, "")

				Dim casServers As DirectoryEntry()
				If exVersion = ExServerVersion.Ex2010 Then
					casServers = Common.Get2010CASServersForSite(_config, "*")
				ElseIf exVersion = ExServerVersion.Ex2013 Then
					casServers = Common.Get2013CASServersForSite(_config, "*")
				ElseIf exVersion = ExServerVersion.Ex2016 Then
					casServers = Common.Get2016CASServersForSite(_config, "*")
				ElseIf exVersion = ExServerVersion.Ex2019 Then
					casServers = Common.Get2019CASServersForSite(_config, "*")
				Else
					Throw New NotSupportedException(String.Format("Only Exchange 2010 and higher support the use of specific CAS Role Servers!  ERROR: Wrong Exchange Version [{0}]", exVersion))
				End If

				Dim casContainer = prod.ThisHost.CASContainer
				Dim siteEntries As New Dictionary(Of String, DirectoryEntry)(StringComparer.OrdinalIgnoreCase)
				Dim sites As New Dictionary(Of String, CASLoadBalancedSite)(StringComparer.OrdinalIgnoreCase)
				Dim foundServers As New Dictionary(Of String, DirectoryEntry)(StringComparer.OrdinalIgnoreCase)
				Dim foundArrays As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
				Dim serverCount As Integer = 0

				For Each casServer In casServers
					serverCount += 1
					Dim siteDN = Common.GetStringProp(casServer, "msExchServerSite", ControlChars.Cr)
					' A site DN such as 'CN=Paris,CN=Sites,...' gives 'Paris': the text from
					' offset 3 up to the first ',cn='.
					Dim siteName = siteDN.Substring(3, siteDN.IndexOf(",cn=", StringComparison.OrdinalIgnoreCase) - 3)

					Dim siteEntry As DirectoryEntry
					' Each site entry is cloned once per site DN and reused for every server in
					' that site. All of them are disposed together at the end.
					If siteEntries.ContainsKey(siteDN) Then
						siteEntry = siteEntries(siteDN)
					Else
						siteEntry = Common.CloneDirEntry(_config, siteDN, "")
						siteEntries(siteDN) = siteEntry
					End If

					' Site children are named by the short site name and looked up at most once
					' per run; later servers in the same site reuse the cached wrapper.
					If Not sites.ContainsKey(siteDN) Then
						If casContainer.HasChild(siteName) Then
							sites(siteDN) = DirectCast(casContainer.GetChildObject(siteName), CASLoadBalancedSite)
						Else
							sites(siteDN) = casContainer.NewChild(Of CASLoadBalancedSite)(siteName)
							sites(siteDN).Create()
						End If
					End If

					Dim casEntry As CASLoadBalancedEntry
					If sites(siteDN).HasChild(casServer.Name) Then
						casEntry = DirectCast(sites(siteDN).GetChildObject(casServer.Name), CASLoadBalancedEntry)
					Else
						casEntry = sites(siteDN).NewChild(Of CASLoadBalancedEntry)(casServer.Name)
						casEntry.Create()
					End If

					' 'site' is stored as the entry's relative name, e.g. 'CN=Paris'. 'version'
					' takes the server's serialNumber text, which ExchangeVersion parses later.
					casEntry.Settings("site") = siteEntry.Name
					casEntry.Settings("distinguishedName") = Common.GetStringProp(casServer, "distinguishedName", ControlChars.Cr)
					casEntry.Settings("fqdn") = Common.GetFQDNFromNetworkAddress(casServer.Properties("networkAddress"))
					casEntry.Settings("version") = Common.GetStringProp(casServer, "serialNumber", ControlChars.Cr)
					casEntry.Settings("objectClass") = casServer.SchemaClassName
					' Keyed by DN so that the next loop can tell which stored server records no
					' longer match a live server.
					foundServers(Common.GetStringProp(casServer, "distinguishedName", ControlChars.Cr)) = casServer
				Next

				' A stored server record whose DN was not listed in this run is flagged
				' isorphaned. Records for client access arrays are handled by the array pass
				' below.
				For Each cas In casContainer.AllCASs
					If cas.Settings("objectClass").Equals("msExchExchangeServer", StringComparison.OrdinalIgnoreCase) AndAlso Not foundServers.ContainsKey(cas.Settings("distinguishedName")) Then
						cas.Settings("isorphaned") = CStr(True)
					End If
				Next

				Dim exchangeServices = Common.GetConfigContainer(_config, "cn=Microsoft Exchange,cn=Services")

				If exVersion = ExServerVersion.Ex2010 Then
					' The array lookup walks the organization, then the administrative group
					' container, then the administrative group with the fixed name, then
					' cn=Arrays. A failure to find that group is swallowed and simply skips the
					' array pass.
					Dim orgEntry = exchangeServices.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchOrganizationContainer", StringComparison.OrdinalIgnoreCase))
					If orgEntry IsNot Nothing Then
						Dim adminGroups = orgEntry.Children.Cast(Of DirectoryEntry).FirstOrDefault(Function(__) __.SchemaClassName.Equals("msExchAdminGroupContainer", StringComparison.OrdinalIgnoreCase))
						If adminGroups IsNot Nothing Then
							Dim adminGroup As DirectoryEntry = Nothing
							Try
								adminGroup = adminGroups.Children.Find("cn=Exchange Administrative Group (FYDIBOHF23SPDLT)")
							Catch ex As Exception
							End Try

							If adminGroup IsNot Nothing Then
								Dim arraysEntry = adminGroup.Children.Find("cn=Arrays")
								If arraysEntry IsNot Nothing Then
									For Each arrayEntry As DirectoryEntry In arraysEntry.Children
										' Each array is keyed by the FQDN taken from its
										' networkAddress, and the same FQDN names its record in
										' the site container.
										Dim arrayFqdn = Common.GetFQDNFromNetworkAddress(arrayEntry.Properties("networkAddress"))
										foundArrays(arrayFqdn) = arrayEntry
										Dim arraySiteDN = Common.GetStringProp(arrayEntry, "msExchServerSite", ControlChars.Cr)

										' A site in which no CAS was found above is cloned here and
										' added to siteEntries. GetChildObject accepts "CN=Paris" and
										' returns Nothing when the site container is missing.
										If Not siteEntries.ContainsKey(arraySiteDN) Then
											siteEntries(arraySiteDN) = Common.CloneDirEntry(_config, arraySiteDN, "")
										End If
										Dim arraySite = DirectCast(casContainer.GetChildObject(siteEntries(arraySiteDN).Name), CASLoadBalancedSite)
										If arraySite Is Nothing Then
											arraySite = casContainer.NewChild(Of CASLoadBalancedSite)(siteEntries(arraySiteDN).Name)
											arraySite.Create()
										End If
										' The site wrapper is stored even for a site that had no
										' servers, so the sites(arraySiteDN) lookups below always
										' find an entry.
										sites(arraySiteDN) = arraySite

										Dim arrayCas As CASLoadBalancedEntry
										If sites(arraySiteDN).HasChild(arrayFqdn) Then
											arrayCas = DirectCast(sites(arraySiteDN).GetChildObject(arrayFqdn), CASLoadBalancedEntry)
										Else
											arrayCas = sites(arraySiteDN).NewChild(Of CASLoadBalancedEntry)(arrayFqdn)
											arrayCas.Create()
										End If

										arrayCas.Settings("fqdn") = arrayFqdn
										arrayCas.Settings("site") = siteEntries(arraySiteDN).Name
										arrayCas.Settings("distinguishedName") = Common.GetStringProp(arrayEntry, "distinguishedName", ControlChars.Cr)
										' Array records carry this fixed version text instead of a
										' serialNumber.
										arrayCas.Settings("version") = "Exchange 2010"
										arrayCas.Settings("objectClass") = arrayEntry.SchemaClassName
									Next
								End If
							End If
						End If
					End If

					' Array records are matched by their child name, which is the FQDN. Any stored
					' array missing from foundArrays is flagged isorphaned.
					For Each cas In casContainer.AllCASArrays
						If cas.Settings("objectClass").Equals("msExchClientAccessArray", StringComparison.OrdinalIgnoreCase) AndAlso Not foundArrays.ContainsKey(cas.Name) Then
							cas.Settings("isorphaned") = CStr(True)
						End If
					Next
				ElseIf exVersion = ExServerVersion.Ex2013 OrElse exVersion = ExServerVersion.Ex2016 OrElse exVersion = ExServerVersion.Ex2019 Then
					' The set ignores case, so a name found on the certificates of several servers
					' is published only once.
					Dim certNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
					For Each casServer In casServers
						Dim casFqdn = Common.GetFQDNFromNetworkAddress(casServer)
						' Each server's RPC endpoint is probed over HTTPS, and GetSANsFromCert
						' caches the result per host for 30 seconds. A failed probe returns an
						' empty SAN list and adds nothing.
						For Each san In GetSANsFromCert("https://" & casFqdn & "/rpc").SANs
							certNames.Add(san)
						Next
					Next

					Dim certNamesContainer = casContainer.CertificateNamesContainer
					For Each certName In certNames
						' Existing names are left untouched, so an Excluded choice made earlier
						' survives later runs. Only new names are created, and they start as not
						' excluded.
						If Not certNamesContainer.HasChild(certName) Then
							Dim newName = certNamesContainer.NewChild(Of CASCertificateName)(certName)
							newName.Create()
							newName.FQDN = certName
							newName.Excluded = False
							newName.Settings("objectclass") = "subjectAlternativeName"
						End If
					Next
				End If
				' This method owns the site entries it cloned and the server entries returned by
				' the lookups, and releases them here together with the services and configuration
				' entries.
				For Each de In siteEntries.Values
					de.Dispose()
				Next
				For Each de In casServers
					de.Dispose()
				Next
				exchangeServices.Dispose()
				_config.Dispose()
				Return True
			End Using
		End Function

		''' <summary>
		''' Connects to the host of url and reports on the TLS certificate it presents: SAN names,
		''' whether it is self-signed, the chain validation result and whether the host matches a
		''' SAN. A result younger than 30 seconds is reused, and each reuse restarts that window.
		''' For example, a probe at 0 s is reused at 20 s and again at 45 s. Exceptions are logged
		''' and returned as a SANinfo with ValidationPassed False.
		''' </summary>
		Public Shared Function GetSANsFromCert(ByVal url As String) As SANinfo
			Dim targetUri As New Uri(url)

			If _previousSANs.ContainsKey(targetUri.Host) Then
				Dim cached = _previousSANs(targetUri.Host)
				If Now.Subtract(cached.LastUpdate).TotalSeconds < 30 Then
					cached.LastUpdate = Now
					_previousSANs(targetUri.Host) = cached
					Return cached
				End If
			End If

			' The service point is shared per scheme and host. A fresh GUID connection group
			' forces a new connection, and so a new TLS handshake, instead of reusing a pooled
			' one.
			Dim sp = ServicePointManager.FindServicePoint(targetUri)
			Dim request = DirectCast(WebRequest.Create(sp.Address), HttpWebRequest)
			request.ConnectionGroupName = Guid.NewGuid.ToString

			Try
				' The response itself is ignored and its errors are swallowed: a 401 or 404 still
				' completes the handshake, and only the certificate left on the service point is
				' needed.
				Try
					Using request.GetResponse()
					End Using
				Catch ex As Exception
				End Try

				' Closes the one-off connection group; sp.Certificate keeps the certificate from
				' the last handshake. If no handshake took place, it is Nothing and reading Handle
				' throws into the outer Catch.
				sp.CloseConnectionGroup(request.ConnectionGroupName)
				Dim cert As New X509Certificate2(sp.Certificate.Handle)
				Dim sanExtension = cert.Extensions("2.5.29.17")
				If sanExtension Is Nothing Then
					Return New SANinfo
				End If

				' Format(True) gives one line per name, such as 'DNS Name=mail.example.com', and
				' the second '='-separated part of each line is kept. A line without '=' throws
				' and is handled by the outer Catch.
				Dim lines = sanExtension.Format(True).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
				Dim sans As New List(Of String)
				For Each line In lines
					sans.Add(line.Split("="c)(1).Trim)
				Next

				' Self-signed is judged only by the subject text being equal to the issuer text,
				' ignoring case.
				Dim info As New SANinfo With {.LastUpdate = Now, .IsSelfSigned = cert.Subject.Equals(cert.Issuer, StringComparison.OrdinalIgnoreCase), .SANs = sans.ToArray, .ServerName = targetUri.Host, .Certificate = cert}

				Try
					' When Verify fails, a chain is built only to collect each status into
					' ValidationFailText, one line per status, and to note an untrusted root.
					info.ValidationPassed = cert.Verify()
					If Not info.ValidationPassed Then
						Dim chain As New X509Chain
						chain.Build(cert)
						For Each status In chain.ChainStatus
							If status.Status = X509ChainStatusFlags.UntrustedRoot Then
								info.IsUntrustedRoot = True
							End If
							info.ValidationFailText &= status.Status.ToString & ": " & status.StatusInformation & vbCrLf
						Next
					End If

					' Each SAN is used as a Like pattern against the host, with both lowercased.
					' So '*.example.com' matches 'mail.example.com', and also 'a.b.example.com'
					' because * spans dots.
					For Each san In info.SANs
						If targetUri.Host.ToLower Like san.ToLower Then
							info.NameIsOnCert = True
							Exit For
						End If
					Next
				Catch ex As Exception
					' An error here keeps the SAN data already gathered but replaces
					' ValidationFailText with the exception message. The result is still cached.
					info.ValidationFailText = ex.Message
				End Try

				' Only results built here reach the cache; the Catch below returns a fresh result
				' on every failure.
				_previousSANs(targetUri.Host) = info
				Return info
			Catch ex As Exception
				' In the stack trace, "Ellerix" in any case is replaced by "Application". The
				' result is appended to UnhandledExceptions.txt beside the executable.
				IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: HelperClass.GetSANsFromCert" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
				Return New SANinfo With {.ValidationPassed = False, .ValidationFailText = ex.Message}
			End Try
		End Function

		Public Shared Function GetRegistrySettingsKey(ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal CompanyName As String, Optional ByVal SettingName As String = "Control", Optional ByVal UseHKLM As Boolean = False, Optional ByVal RegistryLocation As String = "") As RegistryKey
			Dim settingsKey As RegistryKey = Nothing
			Try
				Dim keyPath As String = ""
				If RegistryLocation <> String.Empty Then
					keyPath = RegistryLocation
				Else
					keyPath = "SOFTWARE\" & CompanyName & "\" & ApplicationName & " " & ApplicationVersion & "\" & SettingName
				End If

				If UseHKLM Then
					' CreateSubKey opens the key or creates it. Without write access to HKLM the
					' key is opened read-only; any other failure returns Nothing, so callers must
					' cope with a null key.
					Try
						settingsKey = Registry.LocalMachine.CreateSubKey(keyPath, RegistryKeyPermissionCheck.ReadWriteSubTree)
					Catch ex1 As Exception
						settingsKey = Registry.LocalMachine.OpenSubKey(keyPath, False)
					End Try
				Else
					settingsKey = Registry.CurrentUser.CreateSubKey(keyPath, RegistryKeyPermissionCheck.ReadWriteSubTree)
				End If
			Catch ex As Exception
				Return Nothing
			End Try
			Return settingsKey
		End Function

		''' <summary>
		''' Takes the name parts from the running executable's version resource. When
		''' RegistryLocation is given, the friendly name is passed along but not used, because
		''' GetRegistrySettingsKey then uses the path as given.
		''' </summary>
		Public Shared Function GetAppSettingContainerFromRegistry(Optional ByVal containerName As String = "Control", Optional ByVal UseHKLM As Boolean = False, Optional ByVal RegistryLocation As String = "") As RegistryKey
			If RegistryLocation = String.Empty Then
				Return GetRegistrySettingsKey(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName, Process.GetCurrentProcess.MainModule.FileVersionInfo.FileVersion, Process.GetCurrentProcess.MainModule.FileVersionInfo.CompanyName, containerName, UseHKLM, "")
			Else
				Return GetRegistrySettingsKey(AppDomain.CurrentDomain.FriendlyName, Process.GetCurrentProcess.MainModule.FileVersionInfo.FileVersion, Process.GetCurrentProcess.MainModule.FileVersionInfo.CompanyName, containerName, UseHKLM, RegistryLocation)
			End If
		End Function

		''' <summary>
		''' Fallback for a type when neither the registry nor the built-in defaults supply a value.
		''' COMPLEXTYPE stays Nothing.
		''' </summary>
		Private Shared Function ReturnDefault(ByVal settingType As AppSettingType) As Object
			Dim ret As Object = Nothing
			Select Case settingType
				Case AppSettingType.LOGICALTYPE
					ret = False
				Case AppSettingType.NUMERICTYPE
					ret = 0
				Case AppSettingType.STRINGTYPE
					ret = String.Empty
				Case AppSettingType.COMPLEXTYPE
					ret = Nothing
				Case AppSettingType.STRINGARRAYTYPE
					ret = New String() {}
			End Select
			Return ret
		End Function

		''' <summary>
		''' Reads settingName from the chosen key, falling back first to the built-in default and
		''' then to the type default. If the key cannot be opened, GetValue is called on Nothing and
		''' throws, and the Catch uses the built-in default. For LOGICALTYPE, an Integer result
		''' becomes a Boolean: 0 is False and any other number is True. For example,
		''' '55BrowserDebugTracking' with no registry value gives the default 0, which is returned
		''' as False.
		''' </summary>
		Public Shared Function ObtainAppSetting(ByVal settingName As String, ByVal settingType As AppSettingType, Optional ByVal settingContainer As String = "Control", Optional ByVal UseHKLM As Boolean = False, Optional ByVal RegistryLocation As String = "") As Object
			Dim ret As Object = Nothing
			Try
				Using settingsKey = GetAppSettingContainerFromRegistry(settingContainer, UseHKLM, RegistryLocation)
					ret = settingsKey.GetValue(settingName, GetDefault(settingName))
					' COMPLEXTYPE is returned as a string array, so a REG_SZ value is wrapped in a
					' one-element array; a REG_MULTI_SZ value already arrives as a String().
					If settingType = AppSettingType.COMPLEXTYPE And TypeOf ret Is String Then
						ret = New String() {CStr(ret)}
					End If
				End Using
			Catch ex As Exception
				ret = GetDefault(settingName)
			Finally
				' Runs on both paths, so only COMPLEXTYPE can end up returning Nothing.
				If ret Is Nothing Then
					ret = ReturnDefault(settingType)
				End If
				If settingType = AppSettingType.LOGICALTYPE And TypeOf ret Is Integer Then
					ret = Convert.ToBoolean(ret)
				End If
			End Try
			Return ret
		End Function

		''' <summary>
		''' Infers the type from the .NET type of the value in the HKCU Control key: REG_SZ reads as
		''' String and REG_DWORD as Integer. Anything else, including a missing value, REG_QWORD or
		''' REG_MULTI_SZ, gives COMPLEXTYPE. The built-in defaults are consulted only when the
		''' registry read throws.
		''' </summary>
		Public Shared Function ObtainAppSettingType(ByVal settingname As String) As AppSettingType
			Dim settingValue As Object
			Try
				Using settingsKey = GetRegistrySettingsKey(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName, Process.GetCurrentProcess.MainModule.FileVersionInfo.FileVersion, Process.GetCurrentProcess.MainModule.FileVersionInfo.CompanyName, "Control", False, "")
					settingValue = settingsKey.GetValue(settingname)
				End Using
			Catch ex As Exception
				settingValue = GetDefault(settingname)
			End Try

			If TypeOf settingValue Is String Then
				Return AppSettingType.STRINGTYPE
			ElseIf TypeOf settingValue Is Integer Then
				Return AppSettingType.NUMERICTYPE
			ElseIf TypeOf settingValue Is Boolean Then
				Return AppSettingType.LOGICALTYPE
			Else
				Return AppSettingType.COMPLEXTYPE
			End If
		End Function

		''' <summary>
		''' Writes to the Control key, or to RegistryLocation when one is given. The value's .NET
		''' type decides the registry kind SetValue stores, e.g. Integer becomes REG_DWORD. If HKLM
		''' could only be opened read-only, SetValue throws.
		''' </summary>
		Public Shared Sub PersistAppSetting(ByVal settingName As String, ByVal defaultValue As Object, Optional ByVal UseHKLM As Boolean = False, Optional ByVal RegistryLocation As String = "")
			Using settingsKey = GetRegistrySettingsKey(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName, Process.GetCurrentProcess.MainModule.FileVersionInfo.FileVersion, Process.GetCurrentProcess.MainModule.FileVersionInfo.CompanyName, "Control", UseHKLM, RegistryLocation)
				settingsKey.SetValue(settingName, defaultValue)
			End Using
		End Sub

		''' <summary>
		''' Always writes to the current user's Control key; the UseHKLM argument is not consulted.
		''' </summary>
		Public Shared Sub PersistUISetting(ByVal settingName As String, ByVal defaultValue As Object, Optional ByVal UseHKLM As Boolean = False)
			Using settingsKey = GetRegistrySettingsKey(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName, Process.GetCurrentProcess.MainModule.FileVersionInfo.FileVersion, Process.GetCurrentProcess.MainModule.FileVersionInfo.CompanyName, "Control", False, "")
				settingsKey.SetValue(settingName, defaultValue)
			End Using
		End Sub

		''' <summary>
		''' Deletes from the current user's Control key. A missing value is ignored because of the
		''' False argument.
		''' </summary>
		Public Shared Sub RemoveUISetting(ByVal settingName As String, Optional ByVal UseHKLM As Boolean = False)
			Using settingsKey = GetRegistrySettingsKey(Process.GetCurrentProcess.MainModule.FileVersionInfo.ProductName, Process.GetCurrentProcess.MainModule.FileVersionInfo.FileVersion, Process.GetCurrentProcess.MainModule.FileVersionInfo.CompanyName, "Control", False, "")
				settingsKey.DeleteValue(settingName, False)
			End Using
		End Sub

		''' <summary>
		''' Returns the built-in default for a name, ignoring case, or Nothing when there is none.
		''' The table is filled on first use.
		''' </summary>
		Private Shared Function GetDefault(ByVal theString As String) As Object
			If _default Is Nothing OrElse _default.Count = 0 Then
				RegisterDefaults()
			End If
			If _default.ContainsKey(theString) Then
				Return _default(theString)
			Else
				Return Nothing
			End If
		End Function

		''' <summary>
		''' Synchronized on a Shared method locks on the type, and the emptiness check is repeated
		''' inside, so concurrent first callers fill the table only once.
		''' </summary>
		<MethodImpl(MethodImplOptions.Synchronized)>
		Private Shared Sub RegisterDefaults()
			If _default Is Nothing OrElse _default.Count <= 0 Then
				_default = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
				_default.Add("55BrowserDebugTracking", 0)
			End If
		End Sub

		''' <summary>
		''' Result of one certificate probe. It is a reference type, so the cached instance is the
		''' same object every caller receives.
		''' </summary>
		<Serializable()>
		Public Class SANinfo
			Public ServerName As String
			Public SANs As String() = New String() {}
			Public LastUpdate As DateTime
			Public IsSelfSigned As Boolean
			Public ValidationPassed As Boolean
			Public NameIsOnCert As Boolean
			Public ValidationFailText As String
			Public IsUntrustedRoot As Boolean
			Public Certificate As X509Certificate2
		End Class

		''' <summary>
		''' Requested shape of a setting; ObtainAppSetting uses it to pick a type default and
		''' conversions.
		''' </summary>
		Public Enum AppSettingType As Integer
			NUMERICTYPE = 0
			LOGICALTYPE = 1
			STRINGTYPE = 2
			COMPLEXTYPE = 3
			STRINGARRAYTYPE = 4
		End Enum

		''' <summary>
		''' Exchange generations. CASLoadBalancedEntry.ExchangeVersion maps serialNumber text onto
		''' these, and PublishCASsToSolutionsContainer accepts Ex2010 to Ex2019.
		''' </summary>
		Public Enum ExServerVersion As Integer
			Unknown = 0
			Ex55 = 1
			Ex2000 = 2
			Ex2003 = 3
			Ex2007 = 4
			Ex2010 = 5
			Ex2013 = 6
			Ex2016 = 7
			Ex2019 = 8
			O365 = 9
		End Enum
	End Class

#End Region

#Region " Products Collection "

	''' <summary>
	''' Created once per SolutionSettings and reused, so every product reached through it shares
	''' this instance's root container.
	''' </summary>
	Public ReadOnly Property Products() As ProductsCollection
		Get
			If _products Is Nothing Then
				_products = New ProductsCollection(Me)
			End If

			Return _products
		End Get
	End Property

	''' <summary>
	''' Cache of product containers keyed by name without the 'cn=' prefix, ignoring case.
	''' </summary>
	Public Class ProductsCollection
		Friend Sub New(ByVal ss As SolutionSettings)
			_ss = ss
		End Sub

		Private _products As Dictionary(Of String, ProductContainer) = New Dictionary(Of String, ProductContainer)(StringComparer.OrdinalIgnoreCase)
		Private _ss As SolutionSettings

		''' <summary>
		''' Strips a leading 'cn=' and returns the cached product, or opens it and creates the
		''' directory object when it does not exist. For example, 'CN=Tool' and 'tool' return the
		''' same instance.
		''' </summary>
		Default Public ReadOnly Property Product(Name As String) As ProductContainer
			Get
				If Name.StartsWith("cn=", StringComparison.OrdinalIgnoreCase) Then
					Name = Name.Substring(3)
				End If
				If _products.ContainsKey(Name) Then Return _products.Item(Name)
				Dim newProd As New ProductContainer(Name, _ss.EllerixContainer)
				If Not newProd.Exists Then newProd.Create()
				_products.Item(Name) = newProd
				Return newProd
			End Get
		End Property

		''' <summary>
		''' Lists every child of the root container by name with its first three characters dropped,
		''' so child names are expected to start with 'CN='. Children not yet cached are wrapped as
		''' ProductContainer; a child whose extensionName names another class makes that wrapping
		''' throw ConstraintException.
		''' </summary>
		Public ReadOnly Property ProductNames() As String()
			Get
				Dim ret As New List(Of String)
				'// Get the children names first
				For Each childDe As DirectoryEntry In _ss.EllerixContainer._thisEntry.Children
					Dim newName = childDe.Name.Substring(3)
					If Not _products.ContainsKey(newName) Then
						_products.Item(newName) = DirObjectBase.FromDirEntry(Of ProductContainer)(childDe)
					End If
					ret.Add(newName)
				Next
				Return ret.ToArray
			End Get
		End Property

	End Class

#End Region

#Region " Settings Container classes "

#Region " CAS Load Balancing Dataclass "

	''' <summary>
	''' Holds one workstation's per-site CAS records in a child named CASLoadBalancing:
	''' CASLoadBalancedSite children plus one CASCertificateNames child.
	''' </summary>
	Public Class CASLoadBalancingContainer
		Inherits Container

		Friend Sub New(ByVal parentContainer As WorkstationContainer)
			MyBase.New("CASLoadBalancing", parentContainer)
		End Sub

		Private Sub New(ByVal entry As DirectoryEntry)
			MyBase.New(entry)
		End Sub

		''' <summary>
		''' Gathers the server records, those whose objectClass setting is msExchExchangeServer,
		''' from every site. Each call re-reads the directory.
		''' </summary>
		Public ReadOnly Property AllCASs() As CASLoadBalancedEntry()
			Get
				Dim ret As New List(Of CASLoadBalancedEntry)
				For Each Site In Sites
					ret.AddRange(Site("msExchExchangeServer"))
				Next
				Return ret.ToArray()
			End Get
		End Property

		Public ReadOnly Property AllCASArrays() As CASLoadBalancedEntry()
			Get
				Dim ret As New List(Of CASLoadBalancedEntry)
				For Each Site In Sites
					ret.AddRange(Site("msExchClientAccessArray"))
				Next
				Return ret.ToArray
			End Get
		End Property

		Dim _certNamesContainer As CASCertificateNames
		''' <summary>
		''' Built from Children, which instantiates every child from its extensionName, then keeps
		''' only the site objects.
		''' </summary>
		Public ReadOnly Property Sites As CASLoadBalancedSite()
			Get
				Dim ret As New List(Of CASLoadBalancedSite)
				For Each child In Children
					If TypeOf child Is CASLoadBalancedSite Then
						ret.Add(child)
					End If
				Next
				Return ret.ToArray
			End Get
		End Property

		''' <summary>
		''' Looked up by type among Children first; otherwise it is opened or created under the
		''' fixed name '(CertificateNames)'. The result is cached, so this instance does not notice
		''' a later deletion.
		''' </summary>
		Public ReadOnly Property CertificateNamesContainer As CASCertificateNames
			Get
				If _certNamesContainer IsNot Nothing Then Return _certNamesContainer
				_certNamesContainer = Children.FirstOrDefault(Function(__) TypeOf __ Is CASCertificateNames)
				If _certNamesContainer Is Nothing Then
					_certNamesContainer = NewChild(Of CASCertificateNames)("(CertificateNames)")
					If Not _certNamesContainer.Exists Then _certNamesContainer.Create()
				End If
				Return _certNamesContainer
			End Get
		End Property

		''' <summary>
		''' Writes 0 to the flags attribute of every server record, restarting the balancing done by
		''' GetLeastUsedCAS.
		''' </summary>
		Public Sub ResetUseCounts()
			For Each cas In AllCASs
				cas.UseCount = 0
			Next
		End Sub
	End Class

	''' <summary>
	''' Parent of the certificate name records published for Exchange 2013 and later; each child is
	''' a CASCertificateName.
	''' </summary>
	Public Class CASCertificateNames
		Inherits Container

		Friend Sub New(name As String, parentContainer As CASLoadBalancingContainer)
			MyBase.New(name, parentContainer)
		End Sub
		Private Sub New(entry As DirectoryEntry)
			MyBase.New(entry)
		End Sub

		''' <summary>
		''' Each child is cast to CASCertificateName, so any other object type under this container
		''' makes enumeration throw InvalidCastException.
		''' </summary>
		Public ReadOnly Property AllNames() As String()
			Get
				Dim ret = New List(Of String)
				For Each child As CASCertificateName In MyBase.Children
					ret.Add(child.FQDN)
				Next
				Return ret.ToArray
			End Get
		End Property
		Public ReadOnly Property AllNonExcludedNames() As String()
			Get
				Dim ret = New List(Of String)
				For Each child As CASCertificateName In MyBase.Children
					If Not child.Excluded Then
						ret.Add(child.FQDN)
					End If
				Next
				Return ret.ToArray
			End Get
		End Property
		Public ReadOnly Property AllExcludedNames() As String()
			Get
				Dim ret = New List(Of String)
				For Each child As CASCertificateName In MyBase.Children
					If child.Excluded Then
						ret.Add(child.FQDN)
					End If
				Next
				Return ret.ToArray
			End Get
		End Property
	End Class

	''' <summary>
	''' One SAN name published from a server certificate, with its exclusion flag and timestamps
	''' kept in its settings.
	''' </summary>
	Public Class CASCertificateName
		Inherits Container

		Friend Sub New(name As String, parentContainer As CASCertificateNames)
			MyBase.New(name, parentContainer)
		End Sub
		Private Sub New(entry As DirectoryEntry)
			MyBase.New(entry)
		End Sub

		''' <summary>
		''' Stored as 'True' or 'False'; a missing or unreadable value reads as False. Setting True
		''' also stamps DateExcluded with the current time, while setting False leaves the old stamp
		''' in place.
		''' </summary>
		Public Property Excluded As Boolean
			Get
				Dim ret As Boolean
				Boolean.TryParse(Settings.Value("excluded"), ret)
				Return ret
			End Get
			Set(value As Boolean)
				Settings.Value("excluded") = value.ToString
				If value Then
					DateExcluded = DateTime.Now
				End If
			End Set
		End Property

		''' <summary>
		''' Stored as a tick count. Val reads the leading digits, so a missing value gives 0 ticks,
		''' i.e. DateTime.MinValue.
		''' </summary>
		Public Property DateExcluded As DateTime
			Get
				Dim tickVal = Val(Settings.Value("dateexcluded"))
				Return New DateTime(CLng(tickVal))
			End Get
			Set(value As DateTime)
				Settings.Value("dateexcluded") = value.Ticks
			End Set
		End Property

		''' <summary>
		''' Stored as a tick count in text. Empty reads as DateTime.MinValue, while non-numeric text
		''' makes Long.Parse throw.
		''' </summary>
		Public Property Unreachable() As DateTime
			Get
				Dim outVal = Settings.Value("unreachable")
				If Not String.IsNullOrEmpty(outVal) Then
					Return New DateTime(Long.Parse(outVal))
				Else
					Return DateTime.MinValue
				End If
			End Get
			Set(ByVal value As DateTime)
				Settings.Value("unreachable") = value.Ticks
			End Set
		End Property

		Public Property FQDN As String
			Get
				Return Settings.Value("fqdn")
			End Get
			Set(value As String)
				Settings.Value("fqdn") = value
			End Set
		End Property
	End Class

	''' <summary>
	''' Per-site connection policy kept as settings, plus the server and array records below it.
	''' </summary>
	Public Class CASLoadBalancedSite
		Inherits Container

		Friend Sub New(name As String, parentContainer As CASLoadBalancingContainer)
			MyBase.New(name, parentContainer)
		End Sub

		Private Sub New(entry As DirectoryEntry)
			MyBase.New(entry)
		End Sub

		''' <summary>
		''' Assigning a Boolean to the String setting stores 'True' or 'False', which
		''' Boolean.TryParse reads back.
		''' </summary>
		Public Property MustUseCertificateName As Boolean
			Get
				Dim outVal As Boolean
				Boolean.TryParse(Settings.Value("MustUseCertificateName"), outVal)
				Return outVal
			End Get
			Set(value As Boolean)
				Settings.Value("MustUseCertificateName") = value
			End Set
		End Property

		Public Property CertificatePrincipalName As String
			Get
				Return Settings.Value("PrincipalName")
			End Get
			Set(value As String)
				Settings.Value("PrincipalName") = value
			End Set
		End Property

		''' <summary>
		''' Parsed case-insensitively from the enum name text, which for combined flags looks like
		''' 'Basic, Ntlm'. Missing or unrecognised text makes Enum.Parse throw, and the value then
		''' reads as Unknown.
		''' </summary>
		Public Property AuthmodeForCertificateConnections As IISAuthenticationMode
			Get
				Try
					Return [Enum].Parse(GetType(IISAuthenticationMode), Settings.Value("AuthmodeForCertificateConnections"), True)
				Catch ex As Exception
					Return IISAuthenticationMode.Unknown
				End Try
			End Get
			Set(value As IISAuthenticationMode)
				Settings.Value("AuthmodeForCertificateConnections") = value.ToString
			End Set
		End Property

		Public Property CertificateNameToUse As String
			Get
				Return Settings.Value("CertificateNameToUse")
			End Get
			Set(value As String)
				Settings.Value("CertificateNameToUse") = value
			End Set
		End Property

		Public Property MustUseCASArray As Boolean
			Get
				Dim outval As Boolean
				Boolean.TryParse(Settings.Value("MustUseCASArray"), outval)
				Return outval
			End Get
			Set(value As Boolean)
				Settings.Value("MustUseCASArray") = value
			End Set
		End Property

		Public Property MustUseMailboxServerShortName As Boolean
			Get
				Dim outval As Boolean
				Boolean.TryParse(Settings.Value("MustUseMailboxServerShortName"), outval)
				Return outval
			End Get
			Set(value As Boolean)
				Settings.Value("MustUseMailboxServerShortName") = value
			End Set
		End Property

		Public Property CASArrayToUse As String
			Get
				Return Settings.Value("CasArrayToUse")
			End Get
			Set(value As String)
				Settings.Value("CasArrayToUse") = value
			End Set
		End Property

		''' <summary>
		''' Returns the eligible server of the given version with the lowest UseCount and increments
		''' that count in the directory. A server is eligible when it is not excluded and was marked
		''' unreachable longer ago than the UnreachableCASTimeout setting, in minutes; an unset
		''' timeout reads as 0, so any past mark qualifies. Ties go to the first record because the
		''' comparison is strict: counts 3, 1, 1 pick the second, which becomes 2. Returns Nothing
		''' when no server qualifies.
		''' </summary>
		Public Function GetLeastUsedCAS(ByVal Version As Utility.ExServerVersion) As CASLoadBalancedEntry
			Dim lowestCount = Integer.MaxValue
			Dim targetCAS As CASLoadBalancedEntry = Nothing
			For Each cas In Me("msExchExchangeServer").Where(Function(__) Not __.Excluded AndAlso __.ExchangeVersion = Version AndAlso System.DateTime.Now.Subtract(__.Unreachable).TotalMinutes > Utility.ObtainAppSetting("UnreachableCASTimeout", Utility.AppSettingType.NUMERICTYPE))
				If cas.UseCount < lowestCount Then
					lowestCount = cas.UseCount
					targetCAS = cas
				End If
			Next

			If targetCAS Is Nothing Then
				Return Nothing
			Else
				targetCAS.UseCount += 1
				Return targetCAS
			End If
		End Function

		''' <summary>
		''' Default property. It builds each child from its extensionName type and keeps those whose
		''' objectClass setting matches, ignoring case. Children without extensionName, or whose
		''' type cannot be built, are left out after Debugger.Break.
		''' </summary>
		Default Public ReadOnly Property Children(ByVal objectClass As String) As CASLoadBalancedEntry()
			Get
				Dim ret As New List(Of CASLoadBalancedEntry)
				For Each child As DirectoryEntry In _thisEntry.Children
					Dim extensionName = Common.GetStringProp(child, "extensionName", ControlChars.Cr)
					If Not String.IsNullOrEmpty(extensionName) Then
						Try
							Dim newEntry = DirectCast([Activator].CreateInstance(System.Type.GetType(extensionName), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic, Nothing, {child}, Nothing), DirObjectBase)
							If newEntry.Settings("objectClass").Equals(objectClass, StringComparison.OrdinalIgnoreCase) Then
								ret.Add(newEntry)
							End If
							Continue For
						Catch ex As Exception
							Debugger.Break()
							Continue For
						End Try
					End If
					Debugger.Break()
				Next

				Return ret.ToArray

			End Get
		End Property
	End Class

	''' <summary>
	''' One server or array record inside a site: connection options kept in settings, plus a use
	''' counter kept in the entry's own flags attribute.
	''' </summary>
	Public Class CASLoadBalancedEntry
		Inherits Container

		Friend Sub New(name As String, parentContainer As CASLoadBalancedSite)
			MyBase.New(name, parentContainer)
		End Sub

		Private Sub New(entry As DirectoryEntry)
			MyBase.New(entry)
		End Sub

		'''<summary>
		'''Determines whether to connect to this CAS as the name set in AD without resolving the short server name.
		'''Note: NOT normally needed except in certain situations (like when clients are connecting internally and you have certificates on the back-end names so that the names must be preserved between internal and external if you don't want a security 
		'''warning to ever appear on the client.
		'''</summary>
		Public Property MustUseMailboxServerShortName As Boolean
			Get
				Dim retVal As Boolean
				Boolean.TryParse(Settings.Value("MustUseMailboxServerShortName"), retVal)
				Return retVal
			End Get
			Set(value As Boolean)
				Settings.Value("MustUseMailboxServerShortName") = value.ToString
			End Set
		End Property

		Public Property MustUseCertificateName As Boolean
			Get
				Dim retVal As Boolean
				Boolean.TryParse(Settings.Value("MustUseCertificateName"), retVal)
				Return retVal
			End Get
			Set(value As Boolean)
				Settings.Value("MustUseCertificateName") = value.ToString
			End Set
		End Property

		''' <summary>
		''' Setting Nothing or an empty string removes the stored value, because SettingsManager
		''' drops empty values; the getter then returns an empty string.
		''' </summary>
		Public Property CertificateNameToUse As String
			Get
				Return Settings.Value("CertificateName")
			End Get
			Set(value As String)
				If value = Nothing Then value = ""
				Settings.Value("CertificateName") = value
			End Set
		End Property

		Public Property CertificatePrincipalName As String
			Get
				Return Settings.Value("CertificatePrincipalName")
			End Get
			Set(value As String)
				If value = Nothing Then value = ""
				Settings.Value("CertificatePrincipalName") = value
			End Set
		End Property

		Public Property Excluded As Boolean
			Get
				Dim retVal As Boolean
				Boolean.TryParse(Settings.Value("excluded"), retVal)
				Return retVal
			End Get
			Set(value As Boolean)
				Settings.Value("excluded") = value.ToString
				If value Then
					DateExcluded = DateTime.Now
				End If
			End Set
		End Property

		Public Property DateExcluded As DateTime
			Get
				Dim tickVal = Val(Settings.Value("dateexcluded"))
				Return New DateTime(CLng(tickVal))
			End Get
			Set(value As DateTime)
				Settings.Value("dateexcluded") = value.Ticks
			End Set
		End Property

		''' <summary>
		''' Maps serialNumber text such as 'Version 15.1 (Build 1234.5)' to a generation: 15.2 is
		''' 2019, 15.1 is 2016, any other 15 is 2013, 14 is 2010, 8 is 2007, 6.5 is 2003 and any
		''' other 6 is 2000. The more specific tests come first because the broader ones would also
		''' match. Matching 'ersion' accepts either case of the leading V.
		''' </summary>
		Public ReadOnly Property ExchangeVersion As Utility.ExServerVersion
			Get
				Dim vers = Settings.Value("version")

				If vers.Contains("ersion 15") Then
					If vers.Contains("ersion 15.2") Then
						Return Utility.ExServerVersion.Ex2019
					ElseIf vers.Contains("ersion 15.1") Then
						Return Utility.ExServerVersion.Ex2016
					Else
						Return Utility.ExServerVersion.Ex2013
					End If
				ElseIf vers.Contains("ersion 14") Then
					Return Utility.ExServerVersion.Ex2010
				ElseIf vers.Contains("ersion 8") Then
					Return Utility.ExServerVersion.Ex2007
				ElseIf vers.Contains("ersion 6.5") Then
					Return Utility.ExServerVersion.Ex2003
				ElseIf vers.Contains("ersion 6") Then
					Return Utility.ExServerVersion.Ex2000
				Else
					Return Utility.ExServerVersion.Unknown
				End If
			End Get
		End Property


		''' <summary>
		''' Time the server was last found unreachable, which GetLeastUsedCAS compares with
		''' UnreachableCASTimeout. An unset value reads as DateTime.MinValue, which always passes
		''' that test.
		''' </summary>
		Public Property Unreachable() As DateTime
			Get
				Dim outVal = Settings.Value("unreachable")
				If Not String.IsNullOrEmpty(outVal) Then
					Return New DateTime(Long.Parse(outVal))
				Else
					Return DateTime.MinValue
				End If
			End Get
			Set(ByVal value As DateTime)
				Settings.Value("unreachable") = value.Ticks
			End Set
		End Property

		Public Property SSLRequired As Boolean
			Get
				Dim val As Boolean
				Boolean.TryParse(Settings.Value("SSLRequired"), val)
				Return val
			End Get
			Set(value As Boolean)
				Settings.Value("SSLRequired") = value.ToString
			End Set
		End Property

		''' <summary>
		''' Kept in the entry's flags attribute rather than in the url settings, so it is written on
		''' its own. GetLeastUsedCAS and ResetUseCounts update it.
		''' </summary>
		Public Property UseCount() As Integer
			Get
				Return Common.GetInt32Prop(_thisEntry, "flags")
			End Get
			Set(value As Integer)
				Common.SetProp(_thisEntry, "flags", value, True)
			End Set
		End Property

		Public Property CasServerDN() As String
			Get
				Return Settings.Value("distinguishedName")
			End Get
			Set(value As String)
				Settings.Value("distinguishedName") = value
			End Set
		End Property

		Public Property FQDN As String
			Get
				Return Settings.Value("fqdn")
			End Get
			Set(value As String)
				Settings.Value("fqdn") = value
			End Set
		End Property

		Public Property UseHijack As Boolean
			Get
				Dim retval As Boolean
				Boolean.TryParse(Settings.Value("UseDNSHijack"), retval)
				Return retval
			End Get
			Set(value As Boolean)
				Settings.Value("UseDNSHijack") = value.ToString
			End Set
		End Property


		Public Property HijackedName As String
			Get
				Return Settings.Value("HijackedName")
			End Get
			Set(value As String)
				Settings.Value("HijackedName") = value
			End Set
		End Property

		''' <summary>
		''' Missing or unparseable text reads as Nothing.
		''' </summary>
		Public Property HijackedIP As Net.IPAddress
			Get
				Dim retVal As Net.IPAddress = Nothing
				Net.IPAddress.TryParse(Settings.Value("HijackedIP"), retVal)
				Return retVal
			End Get
			Set(value As Net.IPAddress)
				Settings.Value("HijackedIP") = value.ToString
			End Set
		End Property
		''' <summary>
		''' Binds the server object named by CasServerDN and returns the highest auth mode on its
		''' RPC virtual directory. The bound entry is disposed afterwards.
		''' </summary>
		Public ReadOnly Property OutlookAnywhereAuthType As IISAuthenticationMode
			Get
				Using dirEnt = GetDirEntry()
					Return SolutionSettings.IISHighestSupportedAuthMode(dirEnt)
				End Using
			End Get
		End Property

		''' <summary>
		''' OutlookAnywhereAuthType disposes what this returns, so the caller owns the result.
		''' </summary>
		Public Function GetDirEntry() As DirectoryEntry
			Return Common.CloneDirEntry(_thisEntry, CasServerDN, "")
		End Function
	End Class

	''' <summary>
	''' Use and failure counters for a console under a CAS record, kept in the flags and
	''' objectVersion attributes.
	''' </summary>
	Public Class CASConsoleEntry
		Inherits Container

		Friend Sub New(name As String, parentContainer As CASLoadBalancedEntry)
			MyBase.New(name, parentContainer)
		End Sub

		Private Sub New(entry As DirectoryEntry)
			MyBase.New(entry)
		End Sub

		Public Property UseCount() As Integer
			Get
				Return Common.GetInt32Prop(_thisEntry, "flags")
			End Get
			Set(value As Integer)
				Common.SetProp(_thisEntry, "flags", value, True)
			End Set
		End Property

		Public Property FailCount() As Integer
			Get
				Return Common.GetInt32Prop(_thisEntry, "objectVersion")
			End Get
			Set(value As Integer)
				Common.SetProp(_thisEntry, "objectVersion", value, True)
			End Set
		End Property
	End Class

#End Region

	''' <summary>
	''' Per-product container under the root; its workstation containers are created under it on
	''' demand.
	''' </summary>
	Public Class ProductContainer
		Inherits Container

		Private _workstations As WorkstationCollection
		Private _thisHost As WorkstationContainer

		Friend Sub New(Name As String, parentContainer As Container)
			MyBase.New(Name, parentContainer)
		End Sub
		Private Sub New(entry As DirectoryEntry)
			MyBase.New(entry)
		End Sub

		Public ReadOnly Property Workstations() As WorkstationCollection
			Get
				If _workstations Is Nothing Then
					_workstations = New WorkstationCollection(Me)
				End If
				Return _workstations
			End Get
		End Property

		''' <summary>
		''' This machine's workstation container, named after My.Computer.Name. It is opened or
		''' created on first access and then cached.
		''' </summary>
		Public ReadOnly Property ThisHost() As WorkstationContainer
			Get
				If _thisHost Is Nothing Then
					_thisHost = New WorkstationContainer(My.Computer.Name, Me)
					If Not _thisHost.Exists Then _thisHost.Create()
				End If
				Return _thisHost
			End Get
		End Property

	End Class

	''' <summary>
	''' Cache of the workstation containers under one product, keyed without 'cn=' and ignoring
	''' case.
	''' </summary>
	Public Class WorkstationCollection
		Private _workstations As New Dictionary(Of String, WorkstationContainer)(StringComparer.OrdinalIgnoreCase)
		Private _prod As ProductContainer

		Friend Sub New(prod As ProductContainer)
			_prod = prod
		End Sub

		Default Public ReadOnly Property Workstation(Name As String) As WorkstationContainer
			Get
				If Name.StartsWith("cn=", StringComparison.OrdinalIgnoreCase) Then
					Name = Name.Substring(3)
				End If
				If _workstations.ContainsKey(Name) Then Return _workstations.Item(Name)
				Dim newWorkstation As New WorkstationContainer(Name, _prod)
				If Not newWorkstation.Exists Then newWorkstation.Create()
				_workstations.Item(Name) = newWorkstation
				Return newWorkstation
			End Get
		End Property

		''' <summary>
		''' Each child name loses its first three characters. Uncached children are wrapped as
		''' WorkstationContainer, and the wrapping throws ConstraintException for an extensionName
		''' that names another class.
		''' </summary>
		Public ReadOnly Property WorkstationNames() As String()
			Get
				Dim ret As New List(Of String)
				'// Get the children names first
				For Each childDe As DirectoryEntry In _prod._thisEntry.Children
					Dim newName = childDe.Name.Substring(3)
					If Not _workstations.ContainsKey(newName) Then
						_workstations.Item(newName) = WorkstationContainer.FromDirEntry(childDe)
					End If
					ret.Add(newName)
				Next
				Return ret.ToArray
			End Get
		End Property

	End Class

	''' <summary>
	''' One machine's settings under a product: site lists kept in settings, its CAS container and
	''' nested config containers.
	''' </summary>
	Public Class WorkstationContainer
		Inherits Container

		Private _casContainer As CASLoadBalancingContainer

		Friend Sub New(ByVal Name As String, parentContainer As Container)
			MyBase.New(Name, parentContainer)
		End Sub
		Private Sub New(entry As DirectoryEntry)
			MyBase.New(entry)
		End Sub

		Public Shared Function FromDirEntry(ByVal entry As DirectoryEntry) As WorkstationContainer
			Return New WorkstationContainer(entry)
		End Function
		''' <summary>
		''' Parses a ';'-separated site list, and an unset value returns an empty set. For example,
		''' 'Paris;Rome;' gives {Paris, Rome}, compared ignoring case.
		''' </summary>
		Public Function Get_UseCASArrayForSites() As HashSet(Of String)
			Dim ret As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
			Dim resp = Settings("UseCASArrayForSites")
			If resp = Nothing Then Return ret
			If resp.Contains(";") Then
				For Each s In resp.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
					ret.Add(s)
				Next
			Else
				ret.Add(resp)
			End If
			Return ret

		End Function

		''' <summary>
		''' Writes the list with a trailing ';', e.g. {Paris, Rome} becomes 'Paris;Rome;', so even a
		''' single site contains the separator. An empty sequence stores Nothing, which removes the
		''' setting.
		''' </summary>
		Public Sub Set_UseCASArrayForSites(sites As IEnumerable(Of String))
			If sites.Count = 0 Then
				Settings("UseCASArrayForSites") = Nothing
			Else
				Settings("UseCASArrayForSites") = String.Join(";", sites.ToArray) & ";"
			End If
		End Sub

		''' <summary>
		''' Same format and rules as the CAS-array site list above.
		''' </summary>
		Public Function Get_UseCertificateNameForSites() As HashSet(Of String)
			Dim ret As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
			Dim resp = Settings("UseCertificateNameForSites")
			If resp = Nothing Then Return ret
			If resp.Contains(";") Then
				For Each s In resp.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
					ret.Add(s)
				Next
			Else
				ret.Add(resp)
			End If

			Return ret

		End Function
		''' <summary>
		''' Same format as Set_UseCASArrayForSites: a trailing ';' is added, and an empty sequence
		''' removes the setting.
		''' </summary>
		Public Sub Set_UseCertificateNameForSites(sites As IEnumerable(Of String))
			If sites.Count = 0 Then
				Settings("UseCertificateNameForSites") = Nothing
			Else
				Settings("UseCertificateNameForSites") = String.Join(";", sites.ToArray) & ";"
			End If

		End Sub

		''' <summary>
		''' The wrapper is cached, but existence is checked on every access, so a container deleted
		''' elsewhere is recreated on the next use.
		''' </summary>
		Public ReadOnly Property CASContainer() As CASLoadBalancingContainer
			Get
				If _casContainer Is Nothing Then
					_casContainer = New CASLoadBalancingContainer(Me)
				End If
				If Not _casContainer.Exists Then
					_casContainer.Create()
				End If
				Return _casContainer
			End Get
		End Property

		Private _configs As ConfigCollection

		Public ReadOnly Property Configs() As ConfigCollection
			Get
				If _configs Is Nothing Then
					_configs = New ConfigCollection(Me)
				End If
				Return _configs
			End Get
		End Property

	End Class

	''' <summary>
	''' Cache of config containers under either a workstation or another config, which lets configs
	''' nest.
	''' </summary>
	Public Class ConfigCollection
		Private _Configs As New Dictionary(Of String, ConfigContainer)(StringComparer.OrdinalIgnoreCase)
		Private _prod As Container

		Friend Sub New(ByVal prod As WorkstationContainer)
			_prod = prod
		End Sub

		Friend Sub New(ByVal config As ConfigContainer)
			_prod = config
		End Sub

		Default Public ReadOnly Property Config(ByVal Name As String) As ConfigContainer
			Get
				If Name.StartsWith("cn=", StringComparison.OrdinalIgnoreCase) Then Name = Name.Substring(3)
				If _Configs.ContainsKey(Name) Then Return _Configs.Item(Name)
				Dim newWorkstation As New ConfigContainer(Name, _prod)
				If Not newWorkstation.Exists Then newWorkstation.Create()
				_Configs.Item(Name) = newWorkstation
				Return newWorkstation
			End Get
		End Property

		''' <summary>
		''' Same enumeration as WorkstationNames, wrapping uncached children as ConfigContainer.
		''' </summary>
		Public ReadOnly Property ConfigNames() As String()
			Get
				Dim ret As New List(Of String)
				'// Get the children names first
				For Each childDe As DirectoryEntry In _prod._thisEntry.Children
					Dim newName = childDe.Name.Substring(3)
					If Not _Configs.ContainsKey(newName) Then
						_Configs.Item(newName) = ConfigContainer.FromDirEntry(childDe)
					End If
					ret.Add(newName)
				Next
				Return ret.ToArray
			End Get
		End Property

	End Class

	''' <summary>
	''' A named config that can hold its own sub-configs through SubConfigs.
	''' </summary>
	Public Class ConfigContainer
		Inherits Container

		Private _subConfigs As ConfigCollection

		Friend Sub New(ByVal Name As String, parentContainer As Container)
			MyBase.New(Name, parentContainer)
		End Sub

		Private Sub New(entry As DirectoryEntry)
			MyBase.New(entry)
		End Sub

		Public Shared Function FromDirEntry(ByVal entry As DirectoryEntry) As ConfigContainer
			Return New ConfigContainer(entry)
		End Function

		Public ReadOnly Property SubConfigs() As ConfigCollection
			Get
				If _subConfigs Is Nothing Then
					_subConfigs = New ConfigCollection(Me)
				End If
				Return _subConfigs
			End Get
		End Property

	End Class

#Region " Storage Dataclasses "

	''' <summary>
	''' Base wrapper pairing a DirectoryEntry with its parent wrapper, its name without 'cn=' and a
	''' SettingsManager made on first use. Instances come from the name constructor, which opens the
	''' entry if present or waits for Create, or from the entry constructor, which rebuilds the
	''' parent chain from extensionName values. Failures in Create, Delete, Rename and the existence
	''' check are kept in LastException instead of being thrown.
	''' </summary>
	Public MustInherit Class DirObjectBase
		Implements IDisposable

		Private ReadOnly _name As String
		Private _parent As Container

		Private _settings As SettingsManager

		''' <summary>
		''' Nothing until the object exists. It is Friend so that the collections and
		''' SettingsManager can read its attributes and children directly.
		''' </summary>
		Friend _thisEntry As DirectoryEntry
		''' <summary>
		''' True only for the root container; the root skips the existence lookup and acts as its
		''' own parent.
		''' </summary>
		Private _isRootEntry As Boolean
		Private _lastException As Exception
		Private _disposed As Boolean

		''' <param name="entry">The entry that represents this object.  This is the child "ellerix" entry for
		''' the root object.</param>
		Protected Sub New(ByVal entry As DirectoryEntry)
			' Builds a wrapper from an existing entry. The root is recognised by its organization
			' parent, and an entry without extensionName is taken as a plain object. Otherwise
			' extensionName must begin with this class's full type name, or ConstraintException is
			' thrown. The parent wrapper is built the same way from entry.Parent, so wrapping one
			' entry builds wrappers all the way up to the root.
			Using parent = entry.Parent
				If parent.SchemaClassName.Equals("msExchOrganizationContainer", StringComparison.OrdinalIgnoreCase) Then
					' This is the ROOT object, since its parent is the organization object
					_isRootEntry = True
					_thisEntry = entry
					_parent = Me
				Else
					Dim extensionName = Common.GetStringProp(entry, "extensionName", ControlChars.Cr)
					If String.IsNullOrEmpty(extensionName) Then
						' We are ramming in an unspecified AD object that might as well be thrown into a container.
						_isRootEntry = False
						_thisEntry = entry
						_parent = FromDirEntry(Of Container)(entry.Parent)
					Else
						If extensionName.IndexOf(Me.GetType.FullName, StringComparison.OrdinalIgnoreCase) = 0 Then
							_isRootEntry = False
							Dim parentExtName = Common.GetStringProp(parent, "extensionName", ControlChars.Cr)

							If Not String.IsNullOrEmpty(parentExtName) Then
								' The parent is using a custom class
								_parent = DirectCast([Activator].CreateInstance(System.Type.GetType(parentExtName), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic, Nothing, {entry.Parent}, Nothing), Container)
							Else
								' DirectoryEntry is a Container
								_parent = FromDirEntry(Of Container)(entry.Parent)
							End If
							_thisEntry = entry
						Else
							Throw New ConstraintException("The DirectoryEntry's 'extensionName' does not match the parent class type.  Received '" & extensionName & "' but expected '" & Me.GetType.FullName & "'")
						End If
					End If
				End If
			End Using

			' Drops the first three characters of the relative name, e.g. 'CN=Paris' gives
			' 'Paris'.
			_name = _thisEntry.Name.Substring(3)

		End Sub

		''' <param name="parentContainer">The LDap DirectoryEntry of the parent container</param>
		Friend Sub New(Name As String, parentContainer As DirectoryEntry)
			' Wraps the raw parent entry as a Container first, so the parent chain is rebuilt
			' before this object is opened by name.
			Me.New(Name, FromDirEntry(Of Container)(parentContainer))
		End Sub

		''' <summary>
		''' Strips any prefix whose '=' sits within the first six characters, so 'cn=Paris' and
		''' 'CN=Paris' both become 'Paris'. The parent must exist unless it is the root. The entry
		''' is opened when a child of that name already exists, and otherwise stays Nothing until
		''' Create.
		''' </summary>
		Friend Sub New(Name As String, parentContainer As Container)
			If Name.IndexOf("="c) <= 5 AndAlso Name.IndexOf("="c) >= 0 Then
				_name = Name.Substring(Name.IndexOf("="c) + 1)
			Else
				_name = Name
			End If

			If Not parentContainer.IsRoot AndAlso Not parentContainer.Exists Then Throw New ActiveDirectoryObjectNotFoundException("The parent container does not exist.  Cannot create or open a DirObjectBase when the parent does not exist.")
			_parent = parentContainer
			If Me.Exists Then
				_thisEntry = _parent._thisEntry.Children.Find("cn=" & _name)
			End If
		End Sub

		''' <summary>
		''' Only a True result is remembered; a False answer is worked out again by binding the
		''' parent on each call.
		''' </summary>
		Friend ReadOnly Property IsRoot As Boolean
			Get
				If _isRootEntry Then Return True
				Using parentEntry = _thisEntry.Parent
					_isRootEntry = parentEntry.SchemaClassName.Equals("msExchOrganizationContainer", StringComparison.OrdinalIgnoreCase)
				End Using
				Return _isRootEntry
			End Get
		End Property

		Public ReadOnly Property Name() As String
			Get
				Return _name
			End Get
		End Property
		''' <summary>
		''' Throws when the object does not exist; otherwise returns the object's own DN.
		''' RepresentingObjectDN, by contrast, is the DN stored in its settings.
		''' </summary>
		Public ReadOnly Property SelfDistinguishedName As String
			Get
				If Not Exists() Then Throw New ActiveDirectoryObjectNotFoundException("This entry for this " & Me.ObjectClass & " does not exist.  Create() should be called to create the entry before using this property")
				Return Common.GetStringProp(_thisEntry, "distinguishedName", ControlChars.Cr)
			End Get
		End Property

		''' Gets a unique reference to the object that this object is representing (think "user object", "mailbox object", etc.)
		Public ReadOnly Property RepresentingObjectDN As String
			Get
				If Not Exists() Then Throw New ActiveDirectoryObjectNotFoundException("This entry for this " & Me.ObjectClass & " does not exist.  Create() should be called to create the entry before using this property")
				Return Settings.Value("distinguishedName")
			End Get
		End Property

		''' <summary>
		''' whenCreated and whenChanged are read without checking Exists, so they need _thisEntry to
		''' be set.
		''' </summary>
		Public ReadOnly Property DateCreated As DateTime
			Get
				Return CDate(Common.GetProp(_thisEntry, "whenCreated", False))
			End Get
		End Property

		Public ReadOnly Property DateModified As DateTime
			Get
				Return CDate(Common.GetProp(_thisEntry, "whenChanged", False))
			End Get
		End Property

		Public ReadOnly Property Parent() As Container
			Get
				Return _parent
			End Get
		End Property

		''' <summary>
		''' Every access rechecks Exists with a child lookup under the parent. Only the manager
		''' object is cached, and it reads the attribute afresh on each use.
		''' </summary>
		Public ReadOnly Property Settings() As SettingsManager
			Get
				If Not Exists() Then Throw New MemberAccessException("The entry for this " & Me.ObjectClass & " does not exist.  Create should be called to create the entry before using this property")
				If _settings Is Nothing Then
					_settings = New SettingsManager(Me)
				End If
				Return _settings
			End Get
		End Property

		Public ReadOnly Property Exists() As Boolean
			Get
				Return TestForObject(_name)
			End Get
		End Property


		''' <summary>
		''' Calls T's entry constructor through reflection, including a Private one, which is how
		''' each subclass's private (entry) constructor is reached. Exceptions from that constructor
		''' arrive wrapped in TargetInvocationException.
		''' </summary>
		Public Shared Function FromDirEntry(Of T As DirObjectBase)(ByVal entry As DirectoryEntry) As T
			Return DirectCast([Activator].CreateInstance(GetType(T), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic, Nothing, {entry}, Nothing), T)
		End Function

		''' <summary>
		''' Adds 'cn=&lt;name&gt;' under the parent with ObjectClass and any attributes the class
		''' needs at creation, commits, then sets the description, the advanced-view flag,
		''' extensionName and the display name. extensionName holds this object's .NET type name so
		''' that later reads rebuild the same class. Errors go to LastException and are not thrown,
		''' so success shows only through Exists.
		''' </summary>
		Public Sub Create()
			If Not Exists() Then
				Try
					_thisEntry = _parent._thisEntry.Children.Add("cn=" & _name, Me.ObjectClass)
					For Each attrib In Me.RequiredAttributesOnCreate
						_thisEntry.Properties.Item(attrib.Key).Value = attrib.Value
					Next
					_thisEntry.CommitChanges()

					Common.SetProp(_thisEntry, "adminDescription", "This object supports the Ellerix migration solutions and should not be removed", False)
					Common.SetProp(_thisEntry, "showInAdvancedViewOnly", True, False)
					Common.SetProp(_thisEntry, "extensionName", Me.GetType.FullName, False)
					Common.SetProp(_thisEntry, "displayName", _name, True)
				Catch ex As Exception
					_lastException = ex
				End Try
			End If
		End Sub

		''' <summary>
		''' DeleteTree removes the entry and everything under it; the wrapper is then left without
		''' an entry and Exists turns False.
		''' </summary>
		Public Sub Delete()
			If Exists() Then
				Try
					_thisEntry.DeleteTree()
					_thisEntry.Dispose()
					_thisEntry = Nothing
				Catch ex As Exception
					_lastException = ex
				End Try
			End If
		End Sub

		Public Sub Rename(ByVal NewName As String)
			If Exists() Then
				Try
					_thisEntry.Rename(NewName)
				Catch ex As Exception
					_lastException = ex
				End Try
			End If
		End Sub

		''' <summary>
		''' Find throws when the child is absent, so a missing object shows up here as an exception:
		''' the result is False and the exception stays in LastException. The root always counts as
		''' existing.
		''' </summary>
		Private Function TestForObject(ByVal Name As String) As Boolean
			Try
				If _isRootEntry Then Return True
				_lastException = Nothing
				Dim cnPath = Name
				If Not cnPath.StartsWith("cn=", StringComparison.InvariantCultureIgnoreCase) Then
					cnPath = "cn=" & Name
				End If
				If _parent._thisEntry.Children.Find(cnPath) IsNot Nothing Then
					Return True
				Else
					Return False
				End If
			Catch ex As Exception
				_lastException = ex
				Return False
			End Try
		End Function

		Public ReadOnly Property LastException() As Exception
			Get
				Return _lastException
			End Get
		End Property

		''' <summary>
		''' Gets whether this object was disposed.  Please note that if this is returning True, then the object is in an Error state where it cannot be used and needs to be disposed and recreated
		''' </summary>
		Public ReadOnly Property IsDisposed() As Boolean
			Get
				Return _disposed
			End Get
		End Property

		''' <summary>
		''' Attributes that must be set before the first commit in Create; Group supplies member
		''' here.
		''' </summary>
		Public MustOverride Function RequiredAttributesOnCreate() As Dictionary(Of String, Object)
		Protected MustOverride ReadOnly Property ObjectClass() As String
		''' <summary>
		''' Disposes the parent wrapper too unless it is the root, so disposing a child also
		''' disposes its non-root ancestors. The root's parent is itself, and the IsRoot test keeps
		''' this from recursing.
		''' </summary>
		Public Sub Dispose() Implements IDisposable.Dispose

			If Not _parent Is Nothing AndAlso _parent.IsRoot = False Then
				_parent.Dispose()
				_parent = Nothing
			End If
			If Not _thisEntry Is Nothing Then
				_thisEntry.Dispose()
				_thisEntry = Nothing
			End If
			_disposed = True
		End Sub
	End Class


	''' <summary>
	''' groupOfNames object whose members are other wrapped objects, referenced by DN.
	''' </summary>
	Public Class Group
		Inherits DirObjectBase

		Friend Sub New(ByVal Name As String, parentContainer As Container)
			MyBase.New(Name, parentContainer)
		End Sub

		Friend Sub New(Entry As DirectoryEntry)
			MyBase.New(Entry)
		End Sub

		''' <summary>
		''' Binds each member DN and builds its class from extensionName. Members without
		''' extensionName are left out after Debugger.Break.
		''' </summary>
		Public ReadOnly Property Members As DirObjectBase()
			Get
				Dim ret As New List(Of DirObjectBase)
				For Each member In Common.GetStringArray(_thisEntry, "member")
					Dim memberEntry = Common.CloneDirEntry(_thisEntry, member, "")
					Dim extensionName = Common.GetStringProp(memberEntry, "extensionName", ControlChars.Cr)
					If Not String.IsNullOrEmpty(extensionName) Then
						ret.Add(DirectCast([Activator].CreateInstance(System.Type.GetType(extensionName), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic, Nothing, {memberEntry}, Nothing), DirObjectBase))
					Else
						Debugger.Break()
					End If
				Next
				Return ret.ToArray
			End Get
		End Property

		''' <summary>
		''' Adds the member's DN and commits straight away; the member must already exist.
		''' </summary>
		Public Sub AddMember(ByVal member As DirObjectBase)
			If Not member.Exists Then
				Throw New ActiveDirectoryObjectNotFoundException("The member that is being added does not exist.  The Create() method should be called before attempting to use the object")
			End If
			_thisEntry.Properties.Item("member").Add(member.SelfDistinguishedName)
			_thisEntry.CommitChanges()
		End Sub

		Public Sub RemoveMember(ByVal member As DirObjectBase)
			If Not member.Exists Then
				Throw New ActiveDirectoryObjectNotFoundException("The member that is being added does not exist.  The Create() method should be called before attempting to use the object")
			End If
			' The parent's DN, added at creation, is never removed here, so the group always keeps
			' at least that member, as groupOfNames requires.
			If member.SelfDistinguishedName.Equals(Parent.SelfDistinguishedName, StringComparison.OrdinalIgnoreCase) Then Return
			_thisEntry.Properties.Item("member").Remove(member.SelfDistinguishedName)
			_thisEntry.CommitChanges()
		End Sub

		Public Overrides Function RequiredAttributesOnCreate() As Dictionary(Of String, Object)
			' Seeds member with the parent's DN because a groupOfNames object cannot be created
			' without a member.
			Return New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"member", Me.Parent.SelfDistinguishedName}}
		End Function

		Protected Overrides ReadOnly Property ObjectClass() As String
			Get
				Return "groupOfNames"
			End Get
		End Property

	End Class


	''' <summary>
	''' Generic directory 'container' and base of all the settings containers; its children are
	''' rebuilt as their stored classes.
	''' </summary>
	Public Class Container
		Inherits DirObjectBase

		Friend Sub New(ByVal Name As String, parentContainer As Container)
			MyBase.New(Name, parentContainer)
		End Sub

		Private Sub New(ByVal Name As String, parentEntry As DirectoryEntry)
			MyBase.New(Name, parentEntry)
		End Sub

		Friend Sub New(Entry As DirectoryEntry)
			MyBase.New(Entry)
		End Sub

		Public ReadOnly Property Children As DirObjectBase()
			Get
				Dim ret As New List(Of DirObjectBase)
				For Each child As DirectoryEntry In _thisEntry.Children
					Dim extensionName = Common.GetStringProp(child, "extensionName", ControlChars.Cr)
					If Not String.IsNullOrEmpty(extensionName) Then
						Try
							Dim newEntry = DirectCast([Activator].CreateInstance(System.Type.GetType(extensionName), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic, Nothing, {child}, Nothing), DirObjectBase)
							ret.Add(newEntry)
							Continue For
						Catch ex As Exception
							Debugger.Break()
							Continue For
						End Try
					End If
					Debugger.Break()
				Next

				Return ret.ToArray
			End Get
		End Property

		''' <summary>
		''' Adds 'cn=' when it is missing and reports whether Find locates the child. Any exception,
		''' including not-found, gives False.
		''' </summary>
		Public Function HasChild(ByVal name As String) As Boolean
			Try
				If Not name.StartsWith("cn=", StringComparison.OrdinalIgnoreCase) Then name = "cn=" & name
				If _thisEntry.Children.Find(name) Is Nothing Then
					Return False
				Else
					Return True
				End If
			Catch ex As Exception
				Return False
			End Try
		End Function

		''' <summary>
		''' Opens or creates a new AD entry based on the specified name.  This MUST be a container of the proper type as defined in the constructor for the type.
		''' </summary>
		Public Function NewChild(Of T As DirObjectBase)(ByVal name As String) As T
			' Calls T's (name, parent) constructor with Me as the parent. This binds only when T's
			' constructor accepts this container's type; for example, CASLoadBalancedSite needs a
			' CASLoadBalancingContainer. Any failure, including a parent that does not exist,
			' returns Nothing. Nothing is created in the directory until Create is called.
			Try
				Return DirectCast([Activator].CreateInstance(GetType(T), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic, Nothing, {name, Me}, Nothing), T)
			Catch ex As Exception
				Return Nothing
			End Try
		End Function

		''' <summary>
		''' Adds 'cn=' and then builds the child from its extensionName. An untyped child becomes a
		''' Container or a Group according to its schema class, and any other class returns Nothing.
		''' </summary>
		Public Function GetChildObject(ByVal name As String) As DirObjectBase
			If Not name.StartsWith("cn=", StringComparison.OrdinalIgnoreCase) Then
				name = "cn=" & name
			End If
			If Not HasChild(name) Then Return Nothing
			Dim de = _thisEntry.Children.Find(name)

			Dim extensionName = Common.GetStringProp(de, "extensionName", ControlChars.Cr)
			If Not String.IsNullOrEmpty(extensionName) Then
				Return DirectCast([Activator].CreateInstance(System.Type.GetType(extensionName), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic, Nothing, {de}, Nothing), DirObjectBase)
			ElseIf de.SchemaClassName.Equals("container", StringComparison.OrdinalIgnoreCase) Then
				Return New Container(de)
			ElseIf de.SchemaClassName.Equals("groupofnames", StringComparison.OrdinalIgnoreCase) Then
				Return New Group(de)
			Else
				Debugger.Break()
			End If

			Return Nothing
		End Function

		Public Overrides Function RequiredAttributesOnCreate() As Dictionary(Of String, Object)
			Return New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
		End Function

		Protected Overrides ReadOnly Property ObjectClass() As String
			Get
				Return "container"
			End Get
		End Property
	End Class

	''' <summary>
	''' Reads and writes an object's settings as 'name≥value' strings in its url attribute. Every
	''' read parses the whole attribute, and every write rewrites the whole attribute.
	''' </summary>
	Public Class SettingsManager

		Private _obj As DirObjectBase

		Friend Sub New(obj As DirObjectBase)
			_obj = obj
		End Sub

		''' <summary>
		''' Names compare ignoring case, and a later duplicate wins. The split stops at two parts,
		''' so a value that contains '≥' keeps it in the second part, and such a value is skipped.
		''' For example, 'fqdn≥cas1.example.com' gives fqdn = cas1.example.com.
		''' </summary>
		Private Property AllSettings As Dictionary(Of String, String)
			Get
				Dim ret As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
				For Each val As String In Common.GetStringArray(_obj._thisEntry, StorageProperty)
					If val.Contains(propDelim) Then
						Dim subVal = val.Split(propDelim.ToCharArray, 2)
						If Not subVal(1).Contains(propDelim) Then
							ret(subVal(0)) = subVal(1)

						End If
					End If
				Next
				Return ret
			End Get
			Set(value As Dictionary(Of String, String))
				' Replaces the attribute with one string per pair, in the dictionary's order.
				Dim vals As New List(Of String)

				For Each kvp In value
					vals.Add(kvp.Key & propDelim & kvp.Value)
				Next

				Common.SetProp(_obj._thisEntry, StorageProperty, vals.ToArray, True)
				vals.Clear()
			End Set
		End Property

		Public ReadOnly Property ValueNames() As String()
			Get
				Return New List(Of String)(AllSettings.Keys).ToArray
			End Get
		End Property

		''' <summary>
		''' Case-insensitive test against the names currently stored; the attribute is read once per
		''' call.
		''' </summary>
		Public Function ContainsKey(ByVal Name As String) As Boolean
			For Each key In ValueNames
				If key.Equals(Name, StringComparison.OrdinalIgnoreCase) Then Return True
			Next
			Return False
		End Function

		''' <summary>
		''' Missing names read as an empty string, so an unset value and an empty one look the same.
		''' Setting Nothing or an empty string removes the name, and any other value replaces it.
		''' Each set reads all pairs, changes one and writes them all back.
		''' </summary>
		Default Public Property Value(ByVal Name As String) As String
			Get
				' AllSettings parses the attribute anew on each call, so a hit parses it twice.
				If Not AllSettings.ContainsKey(Name) Then
					Return ""
				Else
					Return AllSettings(Name)
				End If
			End Get
			Set(value As String)
				Dim vals = AllSettings

				If String.IsNullOrEmpty(value) Then
					If vals.ContainsKey(Name) Then
						vals.Remove(Name)
					End If
				Else
					vals(Name) = value
				End If
				AllSettings = vals
			End Set
		End Property

	End Class

#End Region

#End Region

#Region "IDisposable Support"

	Private disposedValue As Boolean ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		' Releases the root Ellerix container. Errors are swallowed so that Dispose never throws.
		If Not Me.disposedValue Then
			If disposing Then
				If Not EllerixContainer Is Nothing Then
					Try
						EllerixContainer.Dispose()
					Catch ex As Exception
						' Suppress exceptions
					End Try
				End If
			End If
		End If
		Me.disposedValue = True
	End Sub

	''' <summary>
	''' Releases only the root container wrapper and suppresses finalization. Cached product and
	''' workstation wrappers are not disposed here.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

#End Region

End Class
