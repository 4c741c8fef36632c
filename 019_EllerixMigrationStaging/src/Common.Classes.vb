Imports System.Security.Cryptography
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports Ellerix.Migration.Staging.LDAP
Imports System.Net
Imports System.IO

''' <summary>
''' Holds connection details for directory servers and the settings used to map directory properties
''' from a source to a target. An EllerixDomainController is built from a server name, port and
''' credentials, and keeps the password only as a Base64 cipher that its Password property decrypts
''' on each read. During construction it resolves the server's FQDN, IP address and default naming
''' context, and on request an EllerixDomainInfo. EllerixDomainInfo in turn builds further
''' EllerixDomainController objects for the role owners it finds, reusing the caller's port, user
''' name, domain and password. Synch_Property records a source attribute, the target it maps to and
''' the links between overriding pairs, and PropsCollection stores these, looks them up by source
''' name and saves or loads them with BinaryFormatter.
''' </summary>
<Serializable()> Public Class EllerixDomainController
    ''' <summary>
    ''' Server name as passed in; DomainControllerName checks it first, and every bind, DNS lookup
    ''' and RootDSE path in this class uses it.
    ''' </summary>
    Dim _domainController As String
    ''' <summary>
    ''' Kept as a string; GetFirstGcSearchRoot converts it with CInt, so a non-numeric value throws
    ''' there.
    ''' </summary>
    Dim _LdapPort As String = "389"
    Dim _userName As String = String.Empty
    ''' <summary>
    ''' Holds the Base64 cipher text written by the constructor, never the plain password.
    ''' </summary>
    Dim _password As String = String.Empty
    Dim _Domain As String = String.Empty
    Dim _LdapConfigContainerPath As String = String.Empty
    Dim _SchemaContainerPath As String = String.Empty
    Dim _DCIP As String = String.Empty
    Dim _DCFQDN As String = String.Empty
    Dim _DCOSVersion As String = String.Empty
    ''' <summary>
    ''' Set only by SetupClass, and only when extended info is requested and EllerixDomainInfo
    ''' construction succeeds; otherwise it stays Nothing.
    ''' </summary>
    Private _DCInfo As EllerixDomainInfo
    Dim _distinguishedName As String
    Dim _lDAPPath As String
    Dim _domainNamingContext As String
    Dim _Exchange2010PowerShellRemoteHost As EXServerInfo = Nothing
    ''' <summary>
    ''' The same key text is given to Encrypt in the constructor and to Decrypt in Password, so both
    ''' must use one value for a stored password to read back.
    ''' </summary>
    Private Shared ReadOnly EncryptionKey As String = "REPLACE-WITH-ENCRYPTION-KEY"
    Public ReadOnly Property DcInfo() As EllerixDomainInfo
        Get
            Return _DCInfo
        End Get
    End Property
    Public ReadOnly Property GetDirObject(ByVal Is55 As Boolean) As DirectoryEntry
        Get
            If _userName <> String.Empty OrElse _Domain <> String.Empty Then
                Return LDAP.Common.GetAdObject(_domainController, _Domain, _userName, Password, Is55, False, Nothing)
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Needs only one of user name or domain to be set; when both are empty it returns Nothing,
    ''' unlike Credentials.
    ''' </summary>
    Public ReadOnly Property GetCredObject() As System.Net.NetworkCredential
        Get
            If _userName <> String.Empty OrElse _Domain <> String.Empty Then
                Return New System.Net.NetworkCredential(_userName, Password, _Domain)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Property Exchange2010PowerShellRemoteHost As EXServerInfo
        Get
            Return _Exchange2010PowerShellRemoteHost
        End Get
        Set(ByVal value As EXServerInfo)
            _Exchange2010PowerShellRemoteHost = value
        End Set
    End Property

    ''' <summary>
    ''' Any exception from LDAP.GetForest is swallowed and becomes Nothing, so callers must test the
    ''' result instead of catching.
    ''' </summary>
    Public ReadOnly Property GetForest As Forest
        Get
            Try
                Return LDAP.GetForest(_domainController, _Domain, _userName, Password)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Falls back in order to the supplied name, then the FQDN found by SetupClass, then the first
    ''' DNS address. The constructor always assigns _domainController, so the later branches matter
    ''' only when it was passed as an empty string or Nothing, since VB treats Nothing as equal to
    ''' String.Empty here.
    ''' </summary>
    Public ReadOnly Property DomainControllerName() As String
        Get
            If _domainController <> String.Empty Then
                Return _domainController
            ElseIf _DCFQDN <> String.Empty Then
                Return _DCFQDN
            ElseIf _DCIP <> String.Empty Then
                Return _DCIP
            Else
                Return String.Empty
            End If
        End Get
    End Property
    Public ReadOnly Property DcOSVersion() As String
        Get
            Return (_DCOSVersion)
        End Get
    End Property
    Public ReadOnly Property DomainControllerFQDN() As String
        Get
            Return (_DCFQDN)
        End Get
    End Property
    Public ReadOnly Property domainControllerIP() As String
        Get
            Return (_DCIP)
        End Get
    End Property
    Public ReadOnly Property LdapPort() As String
        Get
            Return (_LdapPort)
        End Get
    End Property
    Public ReadOnly Property UserName() As String
        Get
            Return (_userName)
        End Get
    End Property
    ''' <summary>
    ''' Decrypts the stored cipher on every read, using the Rijndael provider option of Symmetric
    ''' and the shared key. Any failure in decoding or decrypting yields String.Empty instead of an
    ''' exception, so a bad cipher shows up later as a failed bind, not here.
    ''' </summary>
    Public ReadOnly Property Password() As String
        Get
            Try
                ' This is a Symmetric Encryption class.  Can be used for encrypting and 
                ' decrypting.
                Dim Sym As New Symmetric(Symmetric.Provider.Rijndael, True)

                Dim Data1 As New Data("My Password")

                '' Load the encrypted Cipher from its Base64 String.
                Dim Cipher As New Data
                ' Setting Base64 reverses the constructor's ToBase64 step, so Decrypt receives the
                ' raw cipher.
                Cipher.Base64 = _password

                ' Decrypt the Cipher using the Key and return the decrypted text.
                Return Sym.Decrypt(Cipher, New Data(EncryptionKey)).ToString
            Catch ex As Exception
                Return String.Empty
            End Try

        End Get
    End Property
    Public ReadOnly Property Domain() As String
        Get
            Return (_Domain)
        End Get
    End Property
    Public ReadOnly Property LDAPPath() As String
        Get
            Return (_lDAPPath)
        End Get
    End Property
    Public ReadOnly Property DomainNamingContext() As String
        Get
            Return (_domainNamingContext)
        End Get
    End Property
    ''' <summary>
    ''' Convenience overload that feeds this context's own values, including the decrypted password,
    ''' into the string overload.
    ''' </summary>
    Shared Function IsAdBasedLdapServer(ByVal context As EllerixDomainController) As Boolean
        Return IsAdBasedLdapServer(context.DomainControllerName, context.LdapPort, context.UserName, context.Domain, context.Password)
    End Function

    Shared Function IsAdBasedLdapServer(ByVal DcName As String, ByVal LdapPort As String, ByVal Username As String, ByVal Domain As String, ByVal Password As String) As Boolean
        Try
            Dim DE As DirectoryEntry = Nothing
            DE = LDAP.Common.GetAdObject(String.Concat("LDAP://", DcName, ":", LdapPort), Domain, Username, Password, False, False, Nothing)
            If DE IsNot Nothing Then
                Try
                    ' A failure while closing is ignored, so a successful bind still reports True.
                    DE.Close()

                Catch ex As Exception

                End Try
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' When the user name is qualified, the domain is taken from it and the Domain argument is
    ''' overridden. The password is encrypted before SetupClass runs, because SetupClass reads it
    ''' back through Password. Exceptions from SetupClass, such as an unreachable server or a name
    ''' DNS cannot resolve, leave the constructor.
    ''' </summary>
    Public Sub New(ByVal DcName As String, ByVal LdapPort As String, ByVal Username As String, ByVal Domain As String, ByVal Password As String, ByVal GetExtendedInfo As Boolean, Optional ByVal IsExchange55 As Boolean = False)
        Dim Sym As New Symmetric(Symmetric.Provider.Rijndael, True)
        _domainController = DcName
        _LdapPort = LdapPort
        _userName = Username
        _Domain = Domain
        If Username.Contains("\") Then
            _Domain = Username.Split("\"c)(0)
            _userName = Username.Split("\"c)(1)
        ElseIf Username.Contains("/") Then
            _Domain = Username.Split("/"c)(0)
            _userName = Username.Split("/"c)(1)
        ElseIf Username.Contains("@") Then
            _Domain = Username.Split("@"c)(1)
            _userName = Username.Split("@"c)(0)
        End If
        Dim encrypted As Data = Sym.Encrypt(New Data(Password), New Data(EncryptionKey))
        _password = encrypted.ToBase64
        Try
            SetupClass(GetExtendedInfo, IsExchange55)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Always builds a credential, even when user name and domain are both empty, in contrast to
    ''' GetCredObject.
    ''' </summary>
    Public ReadOnly Property Credentials() As System.Net.NetworkCredential
        Get
            Return New System.Net.NetworkCredential(UserName, Password, Domain)
        End Get
    End Property

    ''' <summary>
    ''' Runs three steps in order: a directory lookup (skipped when Is55 is True), a DNS lookup,
    ''' then a RootDSE read. Only the last step and the extended-info build swallow their errors.
    ''' </summary>
    Private Sub SetupClass(ByVal GetExtenedInfo As Boolean, ByVal Is55 As Boolean)
        If Is55 = False Then
            Dim DcObject As System.DirectoryServices.ActiveDirectory.DomainController = Nothing
            Dim DcContext As DirectoryContext
            DcContext = New DirectoryContext(DirectoryContextType.DirectoryServer, _domainController, _Domain + "\" + _userName, Password)
            DcObject = System.DirectoryServices.ActiveDirectory.DomainController.GetDomainController(DcContext)
            If DcObject IsNot Nothing Then
                Try
                    ' Prefers the name the directory reports; if reading it fails, the supplied
                    ' name is used instead.
                    Me._DCFQDN = DcObject.Name
                Catch ex As Exception
                    Me._DCFQDN = Me._domainController
                End Try
                ' EllerixDomainInfo may construct more EllerixDomainController objects, but it
                ' passes GetExtendedInfo as False, so this nesting stops after one level.
                If GetExtenedInfo = True Then
                    Dim DomainInfo As EllerixDomainInfo
                    Try
                        DomainInfo = New EllerixDomainInfo(DcObject, Me)
                        _DCInfo = DomainInfo
                    Catch ex As Exception
                        _DCInfo = Nothing
                    End Try
                End If
                ' Disposed only after EllerixDomainInfo has read from it; that object keeps copied
                ' values and its own controller objects, not this DomainController.
                DcObject.Dispose()
            End If
        Else
            ' No directory lookup is made on this path; the FQDN starts as the supplied name and
            ' may be replaced by the DNS host name below.
            Me._DCFQDN = Me._domainController
        End If
        Dim IPCollection As System.Net.IPAddress()
        ' Not wrapped in Try, so a name DNS cannot resolve makes the constructor throw. Only the
        ' first address is kept, whatever its address family.
        Dim entry = System.Net.Dns.GetHostEntry(_domainController)
        IPCollection = entry.AddressList
        If (IPCollection Is Nothing = False AndAlso IPCollection.Length <> 0) Then
            _DCIP = IPCollection(0).ToString
        End If
        If Is55 = True Then
            Try
                Dim DcNameFromIp As String = String.Empty
                ' Resolves the same name again to take the canonical host name; failures are
                ' ignored and leave the supplied name in place.
                DcNameFromIp = Dns.GetHostEntry(_domainController).HostName
                If DcNameFromIp <> String.Empty Then
                    _DCFQDN = DcNameFromIp
                End If
            Catch ex As Exception

            End Try

        End If

        Try
            ' RootDSE is bound without explicit credentials, so it runs under the process's own
            ' identity. Any failure leaves DomainNamingContext as Nothing.
            Dim RootDSE As New DirectoryEntry(String.Concat("LDAP://", Me._domainController, ":", Me._LdapPort, "/RootDSE"))
            _domainNamingContext = LDAP.Common.GetStringProp(RootDSE, "defaultNamingContext", vbCr)
            RootDSE.Close()
        Catch ex As Exception

        End Try

    End Sub
    Public Function GetDCContext() As System.DirectoryServices.ActiveDirectory.DomainController
        Dim DcContext As DirectoryContext
        Try
            DcContext = New DirectoryContext(DirectoryContextType.DirectoryServer, _domainController, _Domain + "\" + _userName, Password)
            Return System.DirectoryServices.ActiveDirectory.DomainController.GetDomainController(DcContext)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    Public Function GetFirstGcSearchRoot() As DirectoryEntry

        ' Uses the FQDN resolved by SetupClass rather than the supplied name, and binds with
        ' secure, signed authentication.
        Return LDAP.GetFirstGCInDomain(Me._DCFQDN, Me.Credentials, True, CInt(Me.LdapPort), AuthenticationTypes.Secure Or AuthenticationTypes.Signing, Nothing)
    End Function

End Class


''' <summary>
''' Snapshot of the domain and forest a DC belongs to, plus an EllerixDomainController for each of
''' four operations master roles.
''' </summary>
<Serializable()> Public Class EllerixDomainInfo
    Private _DCMemberofDomain As String
    Private _DCDomainsMode As System.DirectoryServices.ActiveDirectory.DomainMode
    Private _DomainRIDOwnerDC As EllerixDomainController
    Private _DomainPDCOwnerDC As EllerixDomainController
    Private _DomainInfrastructureRoleOwner As EllerixDomainController
    Private _ForestMode As ActiveDirectory.ForestMode
    Private _ForestName As String
    Private _NamingRoleOwner As EllerixDomainController
    ''' <summary>
    ''' Number of DCs in the domain at construction time; it stays 0 if the reads fail before
    ''' reaching it.
    ''' </summary>
    Private _TotalDcs As Integer = 0

    ''' <summary>
    ''' Throws NotSupportedException if either argument is Nothing. The PDC argument is the
    ''' EllerixDomainController that requested this info, not necessarily the PDC role holder. Basic
    ''' values are read first, then the RID, PDC, infrastructure and naming roles in that order. The
    ''' outer Try swallows any failure, so a failure part way through leaves every later field at
    ''' its default.
    ''' </summary>
    Sub New(ByVal DC As System.DirectoryServices.ActiveDirectory.DomainController, ByVal PDC As EllerixDomainController)
        If DC Is Nothing OrElse PDC Is Nothing Then
            Throw New System.NotSupportedException
        End If
        Dim DcToolsObj As EllerixDomainController
        Try
            Me._DCMemberofDomain = DC.Domain.Name
            Me._DCDomainsMode = DC.Domain.DomainMode
            Me._ForestMode = DC.Forest.ForestMode
            Me._ForestName = DC.Forest.Name
            Me._TotalDcs = DC.Domain.DomainControllers.Count

            '' Get the RID owner
            If DC.Domain.RidRoleOwner.Name.ToUpper() <> DC.Name.ToUpper() Then
                Try
                    ' Passes GetExtendedInfo as False so the new controller does not build its own
                    ' EllerixDomainInfo. The decrypted password is encrypted again by the new
                    ' constructor. If construction throws, the field stays Nothing and the next
                    ' role is still tried.
                    DcToolsObj = New EllerixDomainController(DC.Domain.RidRoleOwner.Name, PDC.LdapPort, PDC.UserName, PDC.Domain, PDC.Password, False)
                    If DcToolsObj IsNot Nothing Then
                        Me._DomainRIDOwnerDC = DcToolsObj
                    End If
                Catch ex As Exception

                End Try
            Else
                Me._DomainRIDOwnerDC = PDC
            End If

            '' Get the PDC Role owner
            If DC.Domain.PdcRoleOwner.Name.ToUpper() <> DC.Name.ToUpper() Then
                Try
                    DcToolsObj = New EllerixDomainController(DC.Domain.PdcRoleOwner.Name, PDC.LdapPort, PDC.UserName, PDC.Domain, PDC.Password, False)
                    If DcToolsObj IsNot Nothing Then
                        Me._DomainPDCOwnerDC = DcToolsObj
                    End If
                Catch ex As Exception

                End Try
            Else
                Me._DomainPDCOwnerDC = PDC
            End If

            '' Get the Infrastructure Role owner
            If DC.Domain.InfrastructureRoleOwner.Name.ToUpper() <> DC.Name.ToUpper() Then
                Try
                    DcToolsObj = New EllerixDomainController(DC.Domain.InfrastructureRoleOwner.Name, PDC.LdapPort, PDC.UserName, PDC.Domain, PDC.Password, False)
                    If DcToolsObj IsNot Nothing Then
                        Me._DomainInfrastructureRoleOwner = DcToolsObj
                    End If
                Catch ex As Exception

                End Try
            Else
                Me._DomainInfrastructureRoleOwner = PDC
            End If

            '' Get the namingRole Owner
            If DC.Forest.NamingRoleOwner.Name.ToUpper() <> DC.Name.ToUpper() Then
                Try
                    DcToolsObj = New EllerixDomainController(DC.Forest.NamingRoleOwner.Name, PDC.LdapPort, PDC.UserName, PDC.Domain, PDC.Password, False)
                    If DcToolsObj IsNot Nothing Then
                        Me._NamingRoleOwner = DcToolsObj
                    End If
                Catch ex As Exception

                End Try
            Else
                Me._NamingRoleOwner = PDC
            End If
        Catch ex As Exception

        End Try


    End Sub
    Public ReadOnly Property TotalDCs() As Integer
        Get
            Return Me._TotalDcs
        End Get
    End Property
    Public Property NamingRoleOwner() As EllerixDomainController
        Get
            Return _NamingRoleOwner
        End Get
        Set(ByVal value As EllerixDomainController)
            _NamingRoleOwner = value
        End Set
    End Property
    Public Property ForestName() As String
        Get
            Return _ForestName
        End Get
        Set(ByVal value As String)
            _ForestName = value
        End Set
    End Property
    Public Property ForestMode() As ActiveDirectory.ForestMode
        Get
            Return _ForestMode
        End Get
        Set(ByVal value As ActiveDirectory.ForestMode)
            _ForestMode = value
        End Set
    End Property
    Public Property DomainInfrastructureRoleOwner() As EllerixDomainController
        Get
            Return _DomainInfrastructureRoleOwner
        End Get
        Set(ByVal value As EllerixDomainController)
            _DomainInfrastructureRoleOwner = value
        End Set
    End Property
    Public Property DomainPDCOwnerDC() As EllerixDomainController
        Get
            Return _DomainPDCOwnerDC
        End Get
        Set(ByVal value As EllerixDomainController)
            _DomainPDCOwnerDC = value
        End Set
    End Property
    Public Property DomainRIDOwnerDC() As EllerixDomainController
        Get
            Return _DomainRIDOwnerDC
        End Get
        Set(ByVal value As EllerixDomainController)
            _DomainRIDOwnerDC = value
        End Set
    End Property
    Public Property DCDomainsMode() As System.DirectoryServices.ActiveDirectory.DomainMode
        Get
            Return _DCDomainsMode
        End Get
        Set(ByVal value As System.DirectoryServices.ActiveDirectory.DomainMode)
            _DCDomainsMode = value
        End Set
    End Property
    Public Property DCMemberofDomain() As String
        Get
            Return _DCMemberofDomain
        End Get
        Set(ByVal value As String)
            _DCMemberofDomain = value
        End Set
    End Property
End Class
''' <summary>
''' Outcome of processing one Synch_Property: the property, a failure flag and an optional
''' exception.
''' </summary>
<Serializable()> _
Public Class Synch_PropertyStatus
    Private _Prop As Synch_Property = Nothing
    Private _Failed As Boolean = False
    ''' <summary>
    ''' Marked NonSerialized, so after a serialization round trip Exception is Nothing while Prop
    ''' and Failed keep their values.
    ''' </summary>
    <NonSerialized()> Private _Ex As Exception = Nothing
    Public ReadOnly Property Prop As Synch_Property
        Get
            Return _Prop
        End Get
    End Property
    Public ReadOnly Property Failed As Boolean
        Get
            Return _Failed
        End Get
    End Property
    Public ReadOnly Property Exception As Exception
        Get
            Return _Ex
        End Get
    End Property

    ''' <summary>
    ''' Failed is taken from PropFailed alone, whether or not an exception is supplied.
    ''' </summary>
    Sub New(ByVal P As Synch_Property, ByVal PropFailed As Boolean, Optional ByVal ExError As Exception = Nothing)
        _Prop = P
        _Failed = PropFailed
        If ExError IsNot Nothing Then
            _Ex = ExError
        End If

    End Sub
End Class
''' <summary>
''' Settable credential holder that stores its password encrypted the same way as
''' EllerixDomainController.
''' </summary>
<Serializable()> Public Class NetCredential
    '==============================================================
    Private _ServerName As String = String.Empty
    Private _DcLDAPPort As Integer = 389
    Private _UserName As String = String.Empty
    Private _Domain As String = String.Empty
    Private _password As String = String.Empty
    Private _IsOffice365Based As Boolean = False
    Private Shared ReadOnly EncryptionKey As String = "REPLACE-WITH-ENCRYPTION-KEY"
    '==============================================================
    ReadOnly Property NetworkCreds() As NetworkCredential
        Get
            If String.IsNullOrEmpty(_Domain) Then
                Return Nothing
            End If
            If String.IsNullOrEmpty(_UserName) Then
                Return Nothing
            End If
            Return New System.Net.NetworkCredential(_UserName, Password, _Domain)
        End Get

    End Property
    Public Property IsOffice365Based() As [Boolean]
        Get
            Return _IsOffice365Based
        End Get
        Set(ByVal value As Boolean)
            _IsOffice365Based = value
        End Set
    End Property
    Public Property LdapPort() As Integer
        Get
            Return _DcLDAPPort
        End Get
        Set(ByVal value As Integer)

            _DcLDAPPort = value
        End Set
    End Property
    Public Property ServerName() As String
        Get
            Return _ServerName
        End Get
        Set(ByVal value As String)
            _ServerName = value
        End Set
    End Property
    Public Property Username() As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property
    Public Property Domain() As String
        Get
            Return _Domain
        End Get
        Set(ByVal value As String)
            _Domain = value
        End Set
    End Property
    ''' <summary>
    ''' Getter and setter are the two halves of one scheme: the setter encrypts on each assignment
    ''' and keeps only Base64 text, and the getter decrypts it, returning String.Empty on any
    ''' failure.
    ''' </summary>
    Public Property [Password]() As String
        Get
            Try
                ' This is a Symmetric Encryption class.  Can be used for encrypting and 
                ' decrypting.
                Dim Sym As New Symmetric(Symmetric.Provider.Rijndael, True)

                Dim Data1 As New Data("My Password")

                '' Load the encrypted Cipher from its Base64 String.
                Dim Cipher As New Data
                Cipher.Base64 = _password

                ' Decrypt the Cipher using the Key and return the decrypted text.
                Return Sym.Decrypt(Cipher, New Data(EncryptionKey)).ToString
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
        Set(ByVal value As String)

            ' A new Symmetric with the Rijndael provider option is made for each assignment; the
            ' shared key is what lets the getter reverse it.
            Dim Sym As New Symmetric(Symmetric.Provider.Rijndael, True)

            ' Encrypt the value using the Key.
            Dim encrypted As Data = Sym.Encrypt(New Data(value), New Data(EncryptionKey))

            ' The Data class transports the data in all Base64 strings.  This means you 
            ' can easily convert the Cipher to a database friendly format.
            _password = encrypted.ToBase64


        End Set
    End Property
End Class
''' <summary>
''' Mapping of one directory attribute from source to target, with flags for how it is synchronized
''' and two-way links used when another property overrides its target.
''' </summary>
<Serializable()> Public Class Synch_Property
    Private _SourceProp As String = String.Empty
    Private _TargetProp As String = String.Empty
    Private _SourcePropType As ActiveDirectorySyntax
    Private _TargetPropType As ActiveDirectorySyntax
    Private _IsOverRidden As Boolean = False
    Private _ShowInUI As Boolean = True
    Private _IsEnabled As Boolean = False
    ''' <summary>
    ''' Set only by OverRideProp and cleared by ClearOverRideProp; points to the property whose
    ''' source name this one now writes to.
    ''' </summary>
    Private _OverRideBackLink As Synch_Property = Nothing
    ''' <summary>
    ''' Defaults to 0, but the constructor always assigns the full Int32 range unless narrower
    ''' bounds are given.
    ''' </summary>
    Private _RangeUpper As Integer = 0
    Private _RangeLower As Integer = 0
    Private _IsSingleValued As Boolean = False
    Private _IsCriticalProp As Boolean = False
    Private _IsIndexed As Boolean = False
    Private _IsInGlobalCatalog As Boolean = False
    Private _IsBeingBackLinked As Boolean = False
    ''' <summary>
    ''' Reverse link, set on the other property by OverRideProp so each side of an override can find
    ''' the other.
    ''' </summary>
    Private _BackLinkParent As Synch_Property = Nothing
    Private _RenameWithPrefix As Boolean = False
    Private _RenameWithSuffix As Boolean = False
    Private _Prefix As String = String.Empty
    Private _Suffix As String = String.Empty
    Private _ClearPropOnTargetIfNullOrMissing As Boolean = False
    Property ClearPropOnTargetIfNullOrMissing As Boolean
        Get
            Return _ClearPropOnTargetIfNullOrMissing
        End Get
        Set(value As Boolean)
            _ClearPropOnTargetIfNullOrMissing = value
        End Set
    End Property
    Property RenameWithPrefix As Boolean
        Get
            Return _RenameWithPrefix
        End Get
        Set(value As Boolean)
            _RenameWithPrefix = value
        End Set
    End Property
    Property RenameWithSuffix As Boolean
        Get
            Return _RenameWithSuffix
        End Get
        Set(value As Boolean)
            _RenameWithSuffix = value
        End Set
    End Property
    Property Prefix As String
        Get
            Return _Prefix
        End Get
        Set(value As String)
            _Prefix = value
        End Set
    End Property
    Property Suffix As String
        Get
            Return _Suffix
        End Get
        Set(value As String)
            _Suffix = value
        End Set
    End Property


    Public Property BackLinkParent() As Synch_Property
        Get
            Return _BackLinkParent
        End Get
        Set(ByVal value As Synch_Property)
            _BackLinkParent = value
        End Set
    End Property
    Public Property IsbeingBackLinked() As Boolean
        Get
            Return _IsBeingBackLinked
        End Get
        Set(ByVal value As Boolean)
            _IsBeingBackLinked = value
        End Set
    End Property
    Public Property IsIndexed() As Boolean
        Get
            Return _IsIndexed
        End Get
        Set(ByVal value As Boolean)
            _IsIndexed = value
        End Set
    End Property
    Public Property IsInGlobalCatalog() As Boolean
        Get
            Return _IsInGlobalCatalog
        End Get
        Set(ByVal value As Boolean)
            _IsInGlobalCatalog = value
        End Set
    End Property
    Public Property RangeUpper() As Integer
        Get
            Return _RangeUpper
        End Get
        Set(ByVal value As Integer)
            _RangeUpper = value
        End Set
    End Property
    Public Property RangeLower() As Integer
        Get
            Return _RangeLower
        End Get
        Set(ByVal value As Integer)
            _RangeLower = value
        End Set
    End Property
    Public Property IsCriticalProp() As Boolean
        Get
            Return _IsCriticalProp
        End Get
        Set(ByVal value As Boolean)
            _IsCriticalProp = value
        End Set
    End Property
    Public Property IsSingleValued() As Boolean
        Get
            Return _IsSingleValued
        End Get
        Set(ByVal value As Boolean)
            _IsSingleValued = value
        End Set
    End Property
    Public ReadOnly Property OverRideBackLink() As Synch_Property
        Get
            Return _OverRideBackLink
        End Get
    End Property
    Public Property IsEnabled() As Boolean
        Get
            Return _IsEnabled
        End Get
        Set(ByVal value As Boolean)
            _IsEnabled = value
        End Set
    End Property
    Public Property ShowInUI() As Boolean
        Get
            Return _ShowInUI
        End Get
        Set(ByVal value As Boolean)
            _ShowInUI = value
        End Set
    End Property
    Public ReadOnly Property SourceProp() As String
        Get
            Return _SourceProp
        End Get
    End Property
    Public ReadOnly Property TargetProp() As String
        Get
            Return _TargetProp
        End Get
    End Property
    Public ReadOnly Property SourcePropType() As ActiveDirectorySyntax
        Get
            Return _SourcePropType
        End Get
    End Property
    Public ReadOnly Property TargetPropType() As ActiveDirectorySyntax
        Get
            Return _TargetPropType
        End Get
    End Property
    Public ReadOnly Property IsOverRidden() As Boolean
        Get
            Return _IsOverRidden
        End Get
    End Property

    ''' <summary>
    ''' Target name and type start as copies of the source, so a property with no override writes to
    ''' the attribute of the same name. The default bounds 2147483647 and -2147483648 are
    ''' Int32.MaxValue and Int32.MinValue, the widest range.
    ''' </summary>
    Sub New(ByVal PropSource As String, ByVal PropType As ActiveDirectorySyntax, ByVal IsMultiValued As Boolean, ByVal IsIndexed As Boolean, ByVal IsInGC As Boolean, Optional ByVal RangeUpper As Integer = 2147483647, Optional ByVal RangeLower As Integer = -2147483648)
        _SourceProp = PropSource
        _TargetProp = PropSource
        _SourcePropType = PropType
        _TargetPropType = PropType
        _IsSingleValued = IsMultiValued
        _RangeUpper = RangeUpper
        _RangeLower = RangeLower
        _IsIndexed = IsIndexed
        _IsInGlobalCatalog = IsInGC
    End Sub
    ''' <summary>
    ''' Only SourcePropType is compared. For example, A with source "mail" overridden by B with
    ''' source "targetAddress" of the same syntax gives A.TargetProp "targetAddress" and
    ''' A.IsOverRidden True, while B gets IsbeingBackLinked True, BackLinkParent A and IsEnabled
    ''' False. A Nothing target or a mismatched type throws NotSupportedException before any state
    ''' changes.
    ''' </summary>
    Public Sub OverRideProp(ByVal propTarget As Synch_Property)
        If propTarget Is Nothing Then
            Throw New System.NotSupportedException("Target Property is null")
        End If
        If propTarget.SourcePropType = _SourcePropType Then
            _TargetProp = propTarget.SourceProp
            _IsOverRidden = True
            '' Point the overriderObject to this context
            _OverRideBackLink = propTarget

            propTarget.IsbeingBackLinked = True
            propTarget.BackLinkParent = Me
            propTarget.IsEnabled = False
        Else
            Throw New System.NotSupportedException("The property types must match")
            ' not same - return an exception
        End If
    End Sub

    ''' <summary>
    ''' Restores the target to the source name and unlinks both sides. With no override set, it only
    ''' resets the name and flag. The former target's IsEnabled is left as OverRideProp set it.
    ''' </summary>
    Public Sub ClearOverRideProp()
        '' Clear the target
        _TargetProp = _SourceProp
        _IsOverRidden = False
        '' clear the back link
        If _OverRideBackLink IsNot Nothing Then
            _OverRideBackLink.IsbeingBackLinked = False
            _OverRideBackLink.BackLinkParent = Nothing
        End If
        '' clear back link to null
        _OverRideBackLink = Nothing


    End Sub

End Class
''' <summary>
''' Serializable, so SerializeToFile writes it into the same file as the owning PropsCollection.
''' </summary>
<Serializable()> Public Class PropOptions
    Public MergeTargetMultiValuedProps As Boolean = False
End Class

''' <summary>
''' List of Synch_Property with collection-wide options, searched by source name and persisted as
''' one binary file.
''' </summary>
<Serializable()> Public Class PropsCollection
    Inherits List(Of Synch_Property)
    Private _Options As New PropOptions

    ''' <summary>
    ''' Used only when loading. Returning Nothing from BindToType lets BinaryFormatter resolve the
    ''' type its default way, so types from this class's assembly and ActiveDirectorySyntax load
    ''' normally. Any other type name throws SerializationException and stops the load.
    ''' </summary>
    Private NotInheritable Class PropsCollectionBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Compares simple assembly names, ignoring case, so version and public key in the full
            ' name do not affect the match.
            Dim OwnAssembly As String = GetType(PropsCollection).Assembly.GetName().Name
            Dim RequestedAssembly As String = New System.Reflection.AssemblyName(assemblyName).Name
            If String.Equals(RequestedAssembly, OwnAssembly, StringComparison.OrdinalIgnoreCase) OrElse typeName = GetType(ActiveDirectorySyntax).FullName Then
                Return Nothing
            End If
            Throw New SerializationException("Unexpected type in property file: " & typeName)
        End Function
    End Class

    Public Property Options() As PropOptions
        Get
            Return _Options
        End Get
        Set(ByVal value As PropOptions)
            _Options = value
        End Set
    End Property
    ''' <summary>
    ''' Linear, case-insensitive search on source name only, so an overridden property is still
    ''' found by its original name, not its target.
    ''' </summary>
    Function ContainsProp(ByVal Name As String) As Boolean
        If Me.Count = 0 Then Return False

        For Each Prop As Synch_Property In Me
            If Prop.SourceProp.Equals(Name, StringComparison.InvariantCultureIgnoreCase) = True Then
                Return True
            End If
        Next
        Return False

    End Function
    ''' <summary>
    ''' Returns the first match, so a later item with the same source name is never returned by this
    ''' lookup.
    ''' </summary>
    Function findPropByName(ByVal name As String) As Synch_Property

        If Me.Count = 0 Then Return Nothing

        For Each Prop As Synch_Property In Me
            If Prop.SourceProp.Equals(name, StringComparison.InvariantCultureIgnoreCase) = True Then
                Return Prop
            End If
        Next
        Return Nothing

    End Function
    ''' <summary>
    ''' FileMode.Create replaces an existing file. The whole object graph is written, including
    ''' Options and the override links between properties. The stream is closed in Finally before
    ''' any exception is rethrown.
    ''' </summary>
    Public Sub SerializeToFile(ByVal FileName As String)
        Dim _SerializationStream As FileStream = Nothing
        Try
            _SerializationStream = New FileStream(FileName, FileMode.Create)
            Dim formatter As New BinaryFormatter
            formatter.Serialize(_SerializationStream, Me)
        Catch ex As Exception
            Throw ex
        Finally
            If _SerializationStream IsNot Nothing Then
                _SerializationStream.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Opens the file read-only with shared read access. The list is cleared only after
    ''' deserialization and the cast succeed, so a failed load leaves the current items unchanged.
    ''' Only the items are copied across; this instance's Options are not replaced by the file's.
    ''' </summary>
    Public Sub DeSerializeFromFile(ByVal file As String)
        Dim _SerializationStream As FileStream = Nothing
        Try
            _SerializationStream = New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim formatter As New BinaryFormatter
            formatter.Binder = New PropsCollectionBinder
            Dim DESerializedCollection As PropsCollection
            DESerializedCollection = CType(formatter.Deserialize(_SerializationStream), PropsCollection)
            Me.Clear()
            Me.AddRange(DESerializedCollection.ToArray)
        Catch ex As Exception
            Throw ex
        Finally
            Try
                ' If the FileStream constructor failed, the variable is still Nothing and Close
                ' throws; the inner Try swallows that, so the original exception is the one that
                ' propagates.
                _SerializationStream.Close()
            Catch ex2 As Exception

            End Try

        End Try
    End Sub
End Class
