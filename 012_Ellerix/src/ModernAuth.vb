Option Compare Text

Imports HttpRPC
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

''' <summary>
''' Provides an object for returning and retrieving authentication tokens via RPC calls to a background executable (MapiRC.exe)
''' </summary>
''' <remarks>
''' This class provides a wrapper for an RPC call, it inherits from the client class HttpRpcClient.
''' The client reads the connection details from the Windows registry or from the environment of a running MapiRC.exe,
''' and starts MapiRC.exe if no instance is running.
'''</remarks>
Public Class TokenCache
    Inherits HttpRpcClient

    Private _rpcHost As String
    Private _rpcPort As UInt16
    Private _authID As String
    ''' <summary>
    ''' This is shared by all callers. The first instance CreateInstance builds is returned by every
    ''' later call, even if the registry or the running process changes.
    ''' </summary>
    Private Shared _tokenCache As TokenCache


    ''generates a new instance of the TokenCache object and connects to it automatically
    Public Shared Function CreateInstanceAndConnect() As TokenCache
        Dim tokenCache = CreateInstance()
        tokenCache.Connect()
        Return tokenCache
    End Function

    ''' <summary>
    ''' The registry remote settings are tried first, then a running or newly started MapiRC
    ''' process. Returns Nothing when neither yields a port and an ID.
    ''' </summary>
    Public Shared Function CreateInstance() As TokenCache

        If _tokenCache IsNot Nothing Then
            ' Return singleton value
            Return _tokenCache
        End If

        Dim k = Registry.CurrentUser.CreateSubKey("Software\Ellerix\MapiRC")
        If k IsNot Nothing Then

            Dim remoteHost As String = k.GetValue("RpcHost", ".")

            ' When IsRemote is set, the port and ID come only from the registry and no process is
            ' looked up, so remote mode takes precedence over a local MapiRC.
            If k.GetValue("IsRemote", False) Then
                'Running in remote mode (over TCP/IP and not named pipes) using a port configured in the registry
                Dim rpcPort As UInt16 = CUShort(k.GetValue("ListenPort", 0))
                Dim authID As String = k.GetValue("MapiRCID", "")

                ' Create new TokenCache instance
                _tokenCache = New TokenCache(rpcPort, authID, remoteHost)
                Return _tokenCache
            End If
        End If

        ' Find the MapiRC.exe process - we use the first one found, if any exist, to populate authentication details
        Dim rcProcess As Process = Process.GetProcessesByName("MapiRC").FirstOrDefault()
        ' The relative path resolves against the current working directory, so a launch is tried
        ' only when MapiRC.exe is found there.
        If rcProcess Is Nothing Then
            ' Could not find a process - try launching one
            If IO.File.Exists("MapiRC.exe") Then
                ' Launch MapiRC.exe - this won't work for remote instances, obviously
                rcProcess = Process.Start("MapiRC.exe")
                ' The new process sets its port and ID as it starts: they are read once it
                ' listens on that port.
                Do Until rcProcess.HasExited OrElse Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties.GetActiveTcpListeners.Any(Function(e) e.Port.ToString = ProcessEnvironmentTable.ReadEnvironmentVariables(rcProcess)("ListenPort"))
                    Threading.Thread.Sleep(50)
                Loop
            End If
        End If

        If rcProcess IsNot Nothing Then
            ' Read the required environment variables
            Dim portNum As UInt16 = CType(ProcessEnvironmentTable.ReadEnvironmentVariables(rcProcess)("ListenPort"), UInt16)
            Dim authID As String = ProcessEnvironmentTable.ReadEnvironmentVariables(rcProcess)("MapiRCID")
            ' A zero port or an empty ID leaves the shared instance unset, so a later call tries
            ' again.
            If portNum <> 0 AndAlso Not String.IsNullOrEmpty(authID) Then
                ' Create HttpClient instance
                _tokenCache = New TokenCache(portNum, authID, ".")
                Return _tokenCache
            Else
                ' Couldn't read required environment variables
            End If
        Else
            ' Couldn't find process, is MapiRC.exe running?
        End If

    End Function

    Public Sub New(ByVal port As UInt16, ByVal authID As String, ByVal host As String)
        MyBase.New(host, port, "MapiRC")
        _authID = authID
    End Sub

    Public Function Connect() As Boolean
        Return MyBase.Connect(_authID, False)
    End Function

    ''' <summary>
    ''' Returns Nothing when not connected. The reply fields are 0 access token, 1 expiry, 2 OID, 3
    ''' refresh token, 4 TID and 5 UPN. The Token constructor throws if any of them is empty or the
    ''' expiry is MinValue.
    ''' </summary>
    Default Public ReadOnly Property Token(ByVal UPN As String) As Token
        Get
            If Not IsConnected Then Return Nothing
            Dim authToken As Object = MyBase.Get("Get-ModernAuthToken", CreateParametersObject(New Object()() {New Object() {"username", UPN}}))

            Dim expireDate As DateTime = authToken(1)
            Dim objCreated As New Token(authToken(5), authToken(2), authToken(4), authToken(0), authToken(3), expireDate)

            Return objCreated
        End Get
    End Property

    Default Public ReadOnly Property Token(ByVal UPN As String, ByVal password As String) As Token
        Get
            If Not IsConnected Then Return Nothing
            Dim authToken As Object = MyBase.Get("Get-ModernAuthToken", CreateParametersObject(New Object()() {New Object() {"username", UPN}, New Object() {"password", password}}))

            Dim expireDate As DateTime = authToken(1)
            Dim objCreated As New Token(authToken(5), authToken(2), authToken(4), authToken(0), authToken(3), expireDate)

            Return objCreated
        End Get
    End Property

    Default Public ReadOnly Property Token(ByVal owner As System.Windows.Forms.IWin32Window, ByVal UPN As String, ByVal password As String) As Token
        Get
            If Not IsConnected Then Return Nothing
            ' The window handle is sent as an Int64 so it crosses the call as a plain number.
            Dim authToken As Object = MyBase.Get("Get-ModernAuthToken", CreateParametersObject(New Object()() {New Object() {"username", UPN}, New Object() {"password", password}, New Object() {"owner", owner.Handle.ToInt64()}}))

            Dim expireDate As DateTime = authToken(1)
            Dim objCreated As New Token(authToken(5), authToken(2), authToken(4), authToken(0), authToken(3), expireDate)

            Return objCreated
        End Get
    End Property

    ''' <summary>
    ''' The reply uses the same field layout as the Token properties, so a refreshed Token goes
    ''' through the same constructor checks.
    ''' </summary>
    Public Function RefreshToken(ByVal refresh As String) As Token
        If Not IsConnected Then Return Nothing
        Dim authToken As Object = MyBase.Get("Refresh-ModernAuthToken", CreateParametersObject(New Object()() {New Object() {"refreshToken", refresh}}))

        Dim expireDate As DateTime = authToken(1)
        Dim objCreated As New Token(authToken(5), authToken(2), authToken(4), authToken(0), authToken(3), expireDate)

        Return objCreated
    End Function

End Class
''' <summary>
''' Option Compare Text makes the &lt;&gt; tests in these setters case-insensitive. A token changed
''' only in letter case keeps its DateCreated.
''' </summary>
<Serializable()> _
Public Class Token
    Private _upn As String = ""
    Private _authToken As String = ""
    Private _refreshToken As String = ""
    Private _expireDateUTC As Date
    Private _created As Date
    Private _tID As String
    Private _oID As String

    Public Sub New(ByVal UPN As String, ByVal OID As String, ByVal TID As String, ByVal AuthToken As String, ByVal RefreshToken As String, ByVal ExpireDateUTC As DateTime)
        If String.IsNullOrEmpty(UPN) Then Throw New ArgumentNullException("UPN", "The UPN parameter cannot be null or empty")
        If String.IsNullOrEmpty(OID) Then Throw New ArgumentNullException("OID", "The OID parameter cannot be null or empty")
        If String.IsNullOrEmpty(TID) Then Throw New ArgumentNullException("TID", "The TID parameter cannot be null or empty")
        ' The pattern is unanchored. It needs at least one character other than @ or whitespace on
        ' each side of an @, so "user@host" passes and "user@" fails.
        If Not Regex.IsMatch(UPN, "[^@\s]+@[^@\s]+") Then Throw New ArgumentException("The UPN parameter is not formatted correctly and must be in the username@domain.tld format.  UPN value provided is: " & UPN & "", "UPN")
        If String.IsNullOrEmpty(AuthToken) Then Throw New ArgumentNullException("AuthToken", "The AuthToken parameter cannot be null or empty")
        If String.IsNullOrEmpty(RefreshToken) Then Throw New ArgumentNullException("RefreshToken", "The RefreshToken parameter cannot be null or empty")
        ' Only Date.MinValue, the value of an unset Date, is rejected. Any other past date is
        ' accepted and simply reads as expired.
        If ExpireDateUTC = Date.MinValue Then Throw New ArgumentException("The ExpireDateUTC parameter cannot be equal to or less than zero", "ExpireDateUTC")

        _upn = UPN
        _oID = OID
        _tID = TID
        _authToken = AuthToken
        _refreshToken = RefreshToken
        _expireDateUTC = ExpireDateUTC
        ' DateCreated is local time while the expiry is UTC, so convert one of them before
        ' comparing the two.
        _created = Now
    End Sub

    ''' <summary>
    ''' Changing TID or OID does not reset DateCreated, unlike changing UPN or either token.
    ''' </summary>
    Public Property TID() As String
        Get
            Return _tID
        End Get
        Set(ByVal value As String)
            _tID = value
        End Set
    End Property

    Public Property OID() As String
        Get
            Return _oID
        End Get
        Set(ByVal value As String)
            _oID = value
        End Set
    End Property

    Public Property UPN() As String
        Get
            Return _upn
        End Get
        Set(ByVal value As String)
            If _upn <> value Then
                _created = Now
            End If

            _upn = value
        End Set
    End Property

    Public Property AuthToken() As String
        Get
            Return _authToken
        End Get
        Set(ByVal value As String)
            If _authToken <> value Then
                _created = Now
            End If

            _authToken = value
        End Set
    End Property

    Public Property RefreshToken() As String
        Get
            Return _refreshToken
        End Get
        Set(ByVal value As String)
            If _refreshToken <> value Then
                _created = Now
            End If

            _refreshToken = value
        End Set
    End Property

    Public Property DateCreated() As DateTime
        Get
            Return _created
        End Get
        Set(ByVal value As DateTime)
            _created = value
        End Set
    End Property

    Public ReadOnly Property IsExpired() As Boolean
        Get
            Return Date.UtcNow >= _expireDateUTC
        End Get
    End Property

    Public ReadOnly Property IsNearlyExpired() As Boolean
        Get
            ' The difference goes negative once the token has expired, so this is also True for
            ' expired tokens. Example: expiry 10:00 UTC and now 09:46 UTC gives 14 minutes, so the
            ' result is True.
            Return _expireDateUTC.Subtract(Date.UtcNow).TotalMinutes <= 15
        End Get
    End Property

    Public Property ExpireDateUTC() As Date
        Get
            Return _expireDateUTC
        End Get
        Set(ByVal value As Date)
            _expireDateUTC = value
        End Set
    End Property

End Class
