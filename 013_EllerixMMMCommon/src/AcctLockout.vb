Imports System.DirectoryServices
Imports Ellerix.MMMCommon.EllerixADHelperClass


Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class MigWizard
    ''' <summary>
    ''' Binds to one user account through the WinNT provider on the domain's PDC so the account's
    ''' lockout state can be read and cleared. Dispose releases the bound COM object.
    ''' </summary>
    Public Class AcctLockout
        Implements IDisposable

        Private _IsInitialized As Boolean = False
        Private _AdsUserObject As Object = Nothing
        'variable for lock state (cached)
        Private _IsAccountLocked As Boolean = False
        Private _Account As String = String.Empty
        Private _DomainPDC As String = String.Empty

        Public ReadOnly Property DomainPDC() As String
            Get
                Return _DomainPDC
            End Get
        End Property

        Public ReadOnly Property MonitoredUser() As String
            Get
                Return _Account
            End Get
        End Property

        ''' <summary>
        ''' This re-reads the directory on every call rather than returning the cached field, so a
        ''' lockout set after construction is seen.
        ''' </summary>
        Public ReadOnly Property ISAccountLocked() As Boolean
            Get
                Return CheckaccountLocked()
            End Get
        End Property


        Public ReadOnly Property IsInitialized() As Boolean
            Get
                Return _IsInitialized
            End Get
        End Property


        ''' <summary>
        ''' Returns False when the account was never bound or the write fails. True only means the
        ''' write was committed without error.
        ''' </summary>
        Public Function UnlockAccount() As Boolean
            If (_IsInitialized = True AndAlso _AdsUserObject IsNot Nothing) Then
                Try
                    _AdsUserObject.isaccountlocked = False
                    ' The assignment above changes only the local property cache. SetInfo writes
                    ' it back to the directory.
                    _AdsUserObject.setinfo()
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        End Function

        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    Try
                        ' Errors are swallowed so Dispose can be called even when nothing was
                        ' bound.
                        Marshal.ReleaseComObject(_AdsUserObject)
                    Catch ex As Exception

                    End Try
                End If
            End If
            ' This is set on every call, so a second Dispose does nothing.
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        Public Sub New(ByVal UserName As String, ByVal Domain As String, ByVal password As String)
            InitUser(UserName, Domain, password)
        End Sub


        Private Sub InitUser(ByVal UserName As String, ByVal Domain As String, ByVal password As String)
            Dim oUserObject As Object = Nothing
            Dim oNewadsUser As Object = Nothing
            Dim ads As Object = Nothing
            Dim strUserName As String = String.Empty
            Dim strParentObject As String = String.Empty

            'get user pdc
            _DomainPDC = GetDomainPDC(UserName, Domain, password)
            ' An empty result means every lookup step in GetDomainPDC failed.
            If _DomainPDC = String.Empty Then
                Throw New NotSupportedException("Could not locate the PDC for this domain. Please check DNS, WINS, and permissions.")
            End If

            'connect to user
            Try
                If _DomainPDC <> String.Empty Then
                    oNewadsUser = GetObject("WinNT:")
                    ads = oNewadsUser
                    oUserObject = ads.OpenDSObject("WinNT://" & _DomainPDC & "/" & UserName, Domain & "\" & UserName, password, 0)

                    ' These fields are set only after OpenDSObject succeeds, so a failed bind
                    ' leaves the object uninitialized and the exception reaches the caller.
                    _IsInitialized = True
                    _AdsUserObject = oUserObject
                    _Account = Domain & "\" & UserName
                    ' This primes the cached lock state right after binding.
                    CheckaccountLocked()
                Else
                    _IsInitialized = False
                End If
            Catch ex As Exception

                _IsInitialized = False
                Throw ex
            End Try
        End Sub


        ''' <summary>
        ''' Steps: RootDSE naming context, or a DNS address as fallback, then the domain head's
        ''' fSMORoleOwner, then the dNSHostName of its parent server object. Returns an empty string
        ''' when any step fails.
        ''' </summary>
        Private Function GetDomainPDC(ByVal Username As String, ByVal Domain As String, ByVal Password As String) As String
            ' -- Returns the PDC (FQDN) for a domain.
            ' Requires at least one writable DC (a DC running DNS) exists to start with

            'Variable for the AD object as an ADSI object
            Dim DirEntry As DirectoryEntry = Nothing
            Dim DefaultContext As String = String.Empty
            Dim DomainPDC As String = String.Empty

            ' Try to get the default naming context from the Root DSE, then look up any DC.. it will know who's PDC .. .
            Try
                DirEntry = New DirectoryEntry("LDAP://" & Domain & "/RootDSE", Domain + "\" & Username, Password)
                ' Reading NativeGuid forces the lazy bind, so connection or credential errors are
                ' raised inside this Try.
                Dim RootDSE As String = DirEntry.NativeGuid
                DefaultContext = GetStringProp(DirEntry, "DefaultNamingContext", vbCr)
                DirEntry.Close()
            Catch
            End Try

            ' If the RootDSE Failed, use DNS to get a writable DC we can use . ..
            Try
                ' With the DNS fallback, the first address is bound as an LDAP server path instead
                ' of a naming context.
                If DefaultContext = String.Empty Then
                    Dim hostEntry As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(Domain)
                    ' Use the first address list item of the domain's DNS entry. Currently only supports returning one DNS address .. .
                    DefaultContext = hostEntry.AddressList(0).ToString
                End If
            Catch ex As Exception
            End Try

            ' At this point, if we don't have a DefaultContext, return nothing. We can't do something now . ..
            If DefaultContext = String.Empty Then
                Return String.Empty
            End If

            ' Now, read the PDCe FSMO role owner DN from the writable DC . ..
            Try
                DirEntry = New DirectoryEntry("LDAP://" & DefaultContext, Domain + "\" & Username, Password)
                Dim GFSMO As String = DirEntry.NativeGuid
                ' fSMORoleOwner holds the DN of the PDC emulator's NTDS Settings object. Its
                ' parent is the server object that carries dNSHostName.
                Dim FSMOdn As String = GetStringProp(DirEntry, "fSMORoleOwner", vbCr)
                DirEntry.Close()

                ' Assume the above succeeded, convert this to an FQDN of its parent (server) .. .
                DirEntry = New DirectoryEntry("LDAP://" & FSMOdn, Domain + "\" & Username, Password)
                Dim test As String = DirEntry.NativeGuid
                ' The value is returned by assigning to the function name.
                Using ParentEntry As DirectoryEntry = DirEntry.Parent
                    GetDomainPDC = GetStringProp(ParentEntry, "dNSHostName", vbCr)
                End Using
                Try
                    DirEntry.Close()
                Catch ex As Exception
                End Try

            Catch

                ' Any failure in the FSMO chain is reported as "no PDC".
                Return String.Empty
            Finally
                If DirEntry IsNot Nothing Then DirEntry.Dispose()
            End Try
        End Function


        ''' <summary>
        ''' GetInfo refreshes the cache first. A read failure is treated as locked. When not bound,
        ''' the function returns the default False.
        ''' </summary>
        Private Function CheckaccountLocked() As Boolean
            If (_IsInitialized = True AndAlso _AdsUserObject IsNot Nothing) Then
                Try
                    _AdsUserObject.getinfo()
                    _IsAccountLocked = _AdsUserObject.isaccountlocked
                    Return _IsAccountLocked
                Catch ex As Exception
                    _IsAccountLocked = True
                    Return _IsAccountLocked
                End Try
            Else
            End If
        End Function
    End Class
End Class
