' Holds the connection settings for one Active Directory or LDAP domain controller and works out
' extra facts about it once, at construction. The constructor splits the user name into domain and
' account, stores the password only as Rijndael-encrypted Base64, then calls SetupClass.
' SetupClass fills in the FQDN, optional extended info, IP address and default naming context
' along one of three paths: Exchange 5.5, LDAP365, or a regular AD domain controller. The other
' members rebuild directory entries, credentials, forest and domain controller objects from those
' fields, decrypting the password through the Password property each time. A shared helper checks
' whether a server accepts a bind at all and logs failures to a text file.
Imports System.IO
Imports Ellerix.MMMCommon.EllerixADHelperClass
Imports System.DirectoryServices.ActiveDirectory
Imports System.Net
Imports Ellerix.CommonClasses.LDAP

Namespace DomainObjects
    <Serializable()> Public Class EllerixDomainController
        ''' <summary>
        ''' Set by the constructor and used as the bind target in every LDAP path and DNS lookup
        ''' below.
        ''' </summary>
        Private _domainController As String
        ''' <summary>
        ''' Kept as text because it is joined into "server:port" strings; 389 is the standard LDAP
        ''' port, and GetFirstGcSearchRoot converts it with CInt.
        ''' </summary>
        Private _LdapPort As String = "389"
        Private _userName As String = String.Empty
        ''' <summary>
        ''' Holds Base64 ciphertext, never the plain password; read it only through Password, which
        ''' decrypts it.
        ''' </summary>
        Private _password As String = String.Empty
        Private _Domain As String = String.Empty
        Private _LdapConfigContainerPath As String = String.Empty
        Private _SchemaContainerPath As String = String.Empty
        Private _DCIP As String = String.Empty
        Private _DCFQDN As String = String.Empty
        Private _DCOSVersion As String = String.Empty

        ''' <summary>
        ''' Stays Nothing unless extended info was requested, or forced by LDAP365 mode, and
        ''' building EllerixDomainInfo succeeded.
        ''' </summary>
        Private _DCInfo As EllerixDomainInfo
        Private _distinguishedName As String
        Private _lDAPPath As String
        Private _domainNamingContext As String
        ''' <summary>
        ''' When True, setup skips the DomainController lookup and uses the stored credentials for
        ''' the RootDSE bind.
        ''' </summary>
        Private _IsLDAP365 As Boolean = False

        ''' <summary>
        ''' Gets extended information about a DC
        ''' </summary>
        ''' <value></value>
        ''' <returns>The extended domain information, if it was collected</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DcInfo As EllerixDomainInfo
            Get
                Return Me._DCInfo
            End Get
        End Property
        ''' <summary>
        ''' Default indexed property whose argument selects Exchange 5.5 handling in GetAdObject.
        ''' Returns Nothing when both user name and domain are empty, so callers must check before
        ''' use.
        ''' </summary>
        Default Public ReadOnly Property GetDirObject(ByVal Is55 As Boolean) As DirectoryServices.DirectoryEntry
            Get
                If Me._userName <> String.Empty OrElse Me._Domain <> String.Empty Then
                    Return Ellerix.MMMCommon.EllerixADHelperClass.EllerixADHelper.GetAdObject(_domainController, _Domain, _userName, Me.Password, Is55, False, Nothing)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' Follows the same empty-credential rule as the default property, whereas Credentials
        ''' further down builds a NetworkCredential even when both are empty.
        ''' </summary>
        Public ReadOnly Property GetCredObject As NetworkCredential
            Get
                If Me._userName <> String.Empty OrElse Me._Domain <> String.Empty Then
                    Return New NetworkCredential(Me._userName, Me.Password, Me._Domain)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public Property Exchange2010OrHigher_PowerShellRemoteHost As EllerixADHelperClass.EllerixADHelper.EXServerInfo = Nothing
        Public Property Exchange2010OrHigher_JumpMailbox As New DomainObjects.MigrationSelection

        ''' <summary>
        ''' Any failure, including a bad bind or an unreachable forest, comes back as Nothing rather
        ''' than as an exception.
        ''' </summary>
        Public ReadOnly Property GetForest As Forest
            Get
                Try
                    Return EllerixADHelperClass.EllerixADHelper.GetForest(Me._domainController, Me._Domain, Me._userName, Me.Password)
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Gets the domain controller name
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DomainControllerName() As String
            Get
                ' Falls back from the name given to the constructor, to the resolved FQDN, to the
                ' IP address, and finally to an empty string.
                If Me._domainController <> String.Empty Then
                    Return Me._domainController
                ElseIf Me._DCFQDN <> String.Empty Then
                    Return Me._DCFQDN
                ElseIf Me._DCIP <> String.Empty Then
                    Return Me._DCIP
                Else
                    Return String.Empty
                End If
            End Get
        End Property
        ''' <summary>
        ''' Returns the domain controller OS version
        ''' </summary>
        ''' <value></value>
        ''' <returns>OS version</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DcOSVersion As String
            Get
                Return Me._DCOSVersion
            End Get
        End Property
        ''' <summary>
        ''' Returns the domain controller fully qualified domain name (FQDN)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DomainControllerFQDN() As String
            Get
                Return Me._DCFQDN
            End Get
        End Property

        ''' <summary>
        ''' Gets the domain controller IP address
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property domainControllerIP() As String
            Get
                Return Me._DCIP
            End Get
        End Property

        ''' <summary>
        ''' Gets the domain controller's LDAP port number
        ''' </summary>
        ''' <value></value>
        ''' <returns>The domain controller's LDAP port number </returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LdapPort() As String
            Get
                Return Me._LdapPort
            End Get
        End Property

        ''' <summary>
        ''' Gets a username that has read access to the domain controller to perform readonly/searching operations
        ''' </summary>
        ''' <value></value>
        ''' <returns>The username without the domain part</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property UserName() As String
            Get
                Return Me._userName
            End Get
        End Property
        ''' <summary>
        ''' Gets the domain controller password associated with the username for read only operations
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Password() As String
            Get
                ' Decrypts on every read with the same provider and key constant the constructor
                ' used to encrypt, so the two must stay matched or every read yields an empty
                ' string. Any decryption failure also returns String.Empty instead of throwing.
                Try
                    Dim sp As Encryption.Symmetric = New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
                    Dim oOriginal As Encryption.Data = New Encryption.Data("My Password")
                    Dim oInitVector As Encryption.Data
                    oInitVector = New Encryption.Data
                    oInitVector.Base64 = Me._password
                    Dim oCipbertText As Encryption.Data = sp.Decrypt(oInitVector, New Encryption.Data(EnumAndConstant.__))
                    Return oCipbertText.ToString
                Catch ex As Exception
                    Return String.Empty
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Gets the Domain controller's AD domain name
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Domain() As String
            Get
                Return Me._Domain
            End Get
        End Property

        ''' <summary>
        ''' Returns the LDAP path of the connection
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property LDAPPath() As String
            Get
                Return Me._lDAPPath
            End Get
        End Property

        ''' <summary>
        ''' Returns the default naming context read from the RootDSE
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DomainNamingContext() As String
            Get
                Return Me._domainNamingContext
            End Get
        End Property

#Region "Constructor()"

        ''' <summary>
        ''' Uses DomainControllerName, so an empty controller name falls back to the FQDN or IP, and
        ''' it always tests the domain root rather than RootDSE.
        ''' </summary>
        Public Shared Function IsAdBasedLdapServer(ByVal context As EllerixDomainController) As Boolean
            Return IsAdBasedLdapServer(context.DomainControllerName, context.LdapPort, context.UserName, context.Domain, context.Password, False)
        End Function
        ''' <summary>
        ''' Test if just by specifying the ldap server and port user can bind
        ''' </summary>
        ''' <param name="DcName"></param>
        ''' <param name="LdapPort"></param>
        ''' <param name="Username"></param>
        ''' <param name="Domain"></param>
        ''' <param name="Password"></param>
        ''' <param name="TestViaRootDSE">If true then we use the RootDSE search root to test whereas if false we try binding to the domain root.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsAdBasedLdapServer(ByVal DcName As String, ByVal LdapPort As String, ByVal Username As String, ByVal Domain As String,
                                                   ByVal Password As String, Optional ByVal TestViaRootDSE As Boolean = False) As Boolean
            Try
                Dim root As DirectoryServices.DirectoryEntry = Nothing
                If Not TestViaRootDSE Then
                    root = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & DcName & ":" & LdapPort, Domain, Username, Password, False, False, Nothing)
                Else
                    root = EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & DcName & ":" & LdapPort & "/RootDSE", Domain, Username, Password, False, False, Nothing)
                End If

                ' A non-null entry counts as a successful bind; closing it is best effort, and a
                ' failure to close does not change the result.
                If root IsNot Nothing Then
                    Try
                        root.Close()
                    Catch ex As Exception

                    End Try
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ' Appends a line with a sortable local timestamp, the process name and the message
                ' to UnhandledExceptions.txt beside the executable, then reports the server as not
                ' usable.
                IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: IsADBasedLDAPServer" & vbNewLine & vbTab & ex.Message & vbNewLine & vbNewLine & vbNewLine)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Creates a DC object
        ''' </summary>
        ''' <param name="DcName"></param>
        ''' <param name="LdapPort"></param>
        ''' <param name="Username">needs to be in username@domain.com or domain\username format</param>
        ''' <param name="Domain"></param>
        ''' <param name="Password"></param>
        ''' <param name="GetExtendedInfo"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal DcName As String, ByVal LdapPort As String, ByVal Username As String, ByVal Domain As String, ByVal Password As String,
                       ByVal GetExtendedInfo As Boolean, Optional ByVal IsExchange55 As Boolean = False, Optional ByVal IsLDAP365 As Boolean = False)
            ' Must use the same provider and key constant as the Password property, which decrypts
            ' what is encrypted below.
            Dim cryptoObject As Encryption.Symmetric = New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
            Me._domainController = DcName
            Me._LdapPort = LdapPort
            Me._userName = Username
            Me._Domain = Domain
            Me._IsLDAP365 = IsLDAP365

            ' LDAP365 mode always collects extended info, whatever the caller passed.
            If Me._IsLDAP365 Then
                GetExtendedInfo = True
            End If

            If Username.Contains("\") Then
                Me._Domain = Username.Split("\"c)(0)
                Me._userName = Username.Split("\"c)(1)
            ElseIf Username.Contains("/") Then
                Me._Domain = Username.Split("/"c)(0)
                Me._userName = Username.Split("/"c)(1)
            ElseIf Username.Contains("@") Then
                Me._Domain = Username.Split("@"c)(1)
                Me._userName = Username.Split("@"c)(0)
            End If

            ' Must run before SetupClass, because setup reads Me.Password to bind.
            Dim Cyphertext As Encryption.Data = cryptoObject.Encrypt(New Encryption.Data(Password), New Encryption.Data(EnumAndConstant.__))
            Me._password = Cyphertext.ToBase64

            ' Errors from setup, such as a failed domain controller lookup or DNS resolution, pass
            ' on to the caller, so construction fails.
            Try
                SetupClass(GetExtendedInfo, IsExchange55)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        Public ReadOnly Property Credentials As Net.NetworkCredential
            Get
                Return New Net.NetworkCredential(Me.UserName, Me.Password, Me.Domain)
            End Get
        End Property
        Private Sub SetupClass(ByVal GetExtenedInfo As Boolean, ByVal Is55 As Boolean)
            Dim ctx As System.DirectoryServices.ActiveDirectory.DirectoryContext
            Dim DC As System.DirectoryServices.ActiveDirectory.DomainController = Nothing
            ' Exchange 5.5 mode takes the given name as the FQDN and later refines it by DNS.
            ' LDAP365 mode also takes the given name and never builds a DomainController.
            ' Otherwise the controller is located through a DirectoryServer context.
            If Not Is55 Then

                If Not Me._IsLDAP365 Then
                    ctx = New System.DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryContextType.DirectoryServer, Me._domainController & ":" & Me._LdapPort, Me._Domain & "\" & Me._userName, Me.Password)
                    DC = System.DirectoryServices.ActiveDirectory.DomainController.GetDomainController(ctx)
                Else
                End If
                If Not Me._IsLDAP365 Then
                    If DC IsNot Nothing Then
                        Try
                            ' If the Name property cannot be read, the given controller name is
                            ' used as the FQDN.
                            Me._DCFQDN = DC.Name
                        Catch ex As Exception
                            Me._DCFQDN = Me._domainController
                        End Try
                        If GetExtenedInfo Then
                            Try
                                ' EllerixDomainInfo receives this object before the IP address and
                                ' naming context are set, so both are still empty at that point.
                                Me._DCInfo = New EllerixDomainInfo(DC, Me, False)
                            Catch ex As Exception
                                Me._DCInfo = Nothing
                            End Try
                        End If
                        ' Disposed whether or not extended info was gathered.
                        DC.Dispose()
                    End If
                Else
                    Me._DCFQDN = Me._domainController
                End If
            Else
                Me._DCFQDN = Me._domainController
            End If

            ' The Try has only an empty Finally, so a DNS failure here escapes SetupClass and the
            ' constructor.
            Try
                Dim IPList As System.Net.IPAddress() = Dns.GetHostEntry(Me._domainController).AddressList
                If IPList IsNot Nothing AndAlso IPList.Length <> 0 Then
                    ' Only the first resolved address is kept, in whatever order the resolver
                    ' returns them.
                    Me._DCIP = IPList(0).ToString
                End If
                If Is55 Then
                    Try
                        Dim LookUp As String = String.Empty
                        ' Resolves the name a second time to replace the FQDN with the host name
                        ' DNS reports; a failed lookup leaves the given name in place.
                        LookUp = Dns.GetHostEntry(Me._domainController).HostName
                        If LookUp <> String.Empty Then Me._DCFQDN = LookUp
                    Catch ex As Exception

                    End Try
                End If
            Finally
            End Try

            'The defaultNamingContext attribute of the RootDSE object holds the default search root (domain name)
            Try
                ' Any failure here is swallowed by the outer Catch, leaving the naming context as
                ' Nothing; the inner rethrow in LDAP365 mode only reaches that Catch.
                If Not Me._IsLDAP365 Then
                    ' This DirectoryEntry carries no user name or password, so the bind uses the
                    ' running process's credentials rather than the stored ones.
                    Dim entry As New System.DirectoryServices.DirectoryEntry("LDAP://" & Me._domainController & ":" & Me._LdapPort & "/RootDSE")
                    _domainNamingContext = GetStringProp(entry, "defaultNamingContext", vbCr)
                    entry.Close()
                Else
                    Try
                        Dim oRoot As System.DirectoryServices.DirectoryEntry = Ellerix.MMMCommon.EllerixADHelperClass.EllerixADHelper.GetAdObject("LDAP://" & Me._domainController & ":" & Me._LdapPort & "/RootDSE", Me._Domain, Me._userName, Me.Password, False, False, Nothing)
                        _domainNamingContext = GetStringProp(oRoot, "defaultNamingContext", vbCr)
                        oRoot.Close()
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Catch ex As Exception
            End Try



        End Sub
#End Region
#Region "Functions"

        ''' <summary>
        ''' Returns a Domain Controller Object
        ''' </summary>
        ''' <returns>Object</returns>
        ''' <remarks></remarks>
        Public Function GetDCContext() As System.DirectoryServices.ActiveDirectory.DomainController
            Try
                ' Unlike SetupClass, no port is given in this target. Returns Nothing on any
                ' failure, and the caller owns disposing the returned controller.
                Dim ctx As New System.DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryContextType.DirectoryServer, Me._domainController, Me._Domain & "\" & Me._userName, Me.Password)
                Return System.DirectoryServices.ActiveDirectory.DomainController.GetDomainController(ctx) 'Used to get User friendly DC name
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Function GetFirstGcSearchRoot() As System.DirectoryServices.DirectoryEntry
            Dim err As String = Nothing
            ' Searches from the resolved FQDN with ServerBind and Secure authentication. A
            ' non-numeric port makes CInt throw, and the error text passed back is not examined.
            Return ActiveDirectory.GetFirstGCInDomain(Me._DCFQDN, Me.Credentials, True, CInt(Me.LdapPort), DirectoryServices.AuthenticationTypes.ServerBind Or DirectoryServices.AuthenticationTypes.Secure, err)
        End Function

#End Region 'Functions

    End Class

End Namespace
