' User control for entering an LDAP server (optionally with ":port"), an account and a password,
' and for checking them against Active Directory. The server box holds both host and port, and the
' account box holds both domain and user, so the Server, Port, Username and Domain properties
' parse and rebuild those texts on every read and write. Connect binds to the server's RootDSE,
' lists the domain controllers found under the configuration naming context into the server
' drop-down, and reports through the Connected or ConnectError event. It can run on a worker
' thread, which marshals its UI updates back with Invoke. Credentials can also be filled from or
' saved to a local cache through clsCredentials, or requested remotely: btnStartURL opens a
' WebServiceHost built by CredentialRequest, whose CredentialsReceived and CloseReady events fill
' the fields and close the listener again.
Imports System.ComponentModel
Imports System.DirectoryServices
Imports Infragistics.Win
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.ServiceModel.Web
Imports SimpleWeb
Imports UI.Compression.Zip
Imports System.Threading
Imports ComponentFactory.Krypton.Toolkit

Public Class ADCredentialSelector
#Region "Constructors"
    ''' <summary>
    ''' Raised when a succesful connection to the of DCs in the default NC.
    ''' 
    ''' </summary>
    ''' <param name="ConnectedCredentials">The Connection object that was used.</param>
    ''' <remarks>Don't change the Credentials through this event as it will have no effect</remarks>
    Public Event Connected(ByVal ConnectedCredentials As Connection)

    ''' <summary>
    ''' Raised when a credential connection attempt fails.
    ''' </summary>
    ''' <param name="Ex">The exception object</param>
    Public Event ConnectError(ByVal Ex As Exception)

    ''' <summary>
    ''' Brute forced event handler for the Domain, Username and Password textbox values.  Always after the value has changed.
    ''' </summary>
    ''' <param name="Sender">Sender Object</param>
    ''' <remarks></remarks>
    Public Event UserDataChanged(ByVal Sender As Object)

    ''' <summary>
    ''' Raised after a cache entry is picked in frmCredentials but before the fields are filled; a
    ''' handler can set cancel to True to leave the server, account and password boxes unchanged.
    ''' </summary>
    Public Event CredentialsSelectedFromCache(ByVal serverName As String, ByVal cred As System.Net.NetworkCredential, ByRef cancel As Boolean)

    ''' <summary>
    ''' Shows the cached-credential picker modally; only an OK result with no cancellation from
    ''' CredentialsSelectedFromCache copies its server, username and password into the three boxes.
    ''' </summary>
    Private Sub btnSelectCreds_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectCreds.Click
        Dim frm As New frmCredentials()
        If frm.ShowDialog(Me) = DialogResult.OK Then
            Dim cancel As Boolean
            RaiseEvent CredentialsSelectedFromCache(frm.SelectedServer, New System.Net.NetworkCredential(frm.SelectedUsername, frm.SelectedPassword), cancel)
            If cancel Then Return

            txtAccount.Text = frm.SelectedUsername
            txtDC.Text = frm.SelectedServer
            txtPassword.Text = frm.SelectedPassword
        End If
        frm.Close()
        frm = Nothing
    End Sub
    ''' <summary>
    ''' Upserts the current fields into the local cache: an entry whose server and username both
    ''' match the box texts, ignoring case, only gets its password replaced; otherwise a new entry
    ''' is added. The server compared is the raw box text, so "dc1" and "dc1:389" are separate
    ''' entries.
    ''' </summary>
    Private Sub btnSaveCreds_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveCreds.Click
        Try
            ' The whole control is disabled while the cache is loaded and written; the Finally
            ' restores it even when Load or Save throws or the early Exit Sub is taken.
            Me.Enabled = False
            'Lets save these creds
            Dim creds As clsCredentials = clsCredentials.Load()

            For Each savedCred As Connection In creds
                If savedCred.Server.Equals(txtDC.Text, StringComparison.OrdinalIgnoreCase) AndAlso savedCred.Username.Equals(txtAccount.Text, StringComparison.OrdinalIgnoreCase) Then
                    savedCred.Password = txtPassword.Text
                    creds.Save()
                    Exit Sub
                End If
            Next
            creds.AddCredential(txtAccount.Text, txtPassword.Text, txtDC.Text)
            creds.Save()
        Finally
            Me.Enabled = True
        End Try
    End Sub

#End Region
#Region "Properties"
    Private _hideWebRequestOption As Boolean

    ''' <summary>
    ''' Hiding removes the request, copy and URL controls; showing again brings back only the
    ''' request button, because the copy button and URL label are shown by
    ''' enableHttpRequestForSourceCreds once a listener is running.
    ''' </summary>
    Public Property HideWebRequestOption As Boolean
        Get
            Return _hideWebRequestOption
        End Get
        Set(ByVal value As Boolean)
            _hideWebRequestOption = value
            If value Then
                btnStartURL.Visible = False
                btnCopyURL.Visible = False
                lblURL.Visible = False
            Else
                btnStartURL.Visible = True
                btnCopyURL.Visible = False
                lblURL.Visible = False
            End If
        End Set
    End Property

    Private _centerControls As Boolean = True

    ''' <summary>
    ''' Only the server, account and password boxes are re-anchored. Anchoring to Left and Right
    ''' without Top keeps their relative vertical position, so they stay centered as the group
    ''' resizes; with Top they stay pinned to the upper edge.
    ''' </summary>
    Public Property CenterControls() As Boolean
        Get
            Return _centerControls
        End Get
        Set(ByVal value As Boolean)
            _centerControls = value
            If value Then
                For Each ctrl As Control In grpMain.Panel.Controls
                    If ctrl.Name = txtDC.Name OrElse ctrl.Name = txtAccount.Name OrElse ctrl.Name = txtPassword.Name Then
                        ctrl.Anchor = AnchorStyles.Left Or AnchorStyles.Right
                    End If
                Next
            Else
                For Each ctrl As Control In grpMain.Panel.Controls
                    If ctrl.Name = txtDC.Name OrElse ctrl.Name = txtAccount.Name OrElse ctrl.Name = txtPassword.Name Then
                        ctrl.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                    End If
                Next
            End If
        End Set
    End Property
    Private _hideSelectCredentialButton As Boolean

    Public Property HideSelectCredentialButton() As Boolean
        Get
            Return _hideSelectCredentialButton
        End Get
        Set(ByVal value As Boolean)
            _hideSelectCredentialButton = value
            btnSelectCreds.Visible = Not _hideSelectCredentialButton
        End Set
    End Property
    Private _hideSaveCredentialsButton As Boolean

    Public Property HideSaveCredentialsButton() As Boolean
        Get
            Return _hideSaveCredentialsButton
        End Get
        Set(ByVal value As Boolean)
            _hideSaveCredentialsButton = value
            btnSaveCreds.Visible = Not _hideSaveCredentialsButton
        End Set
    End Property

    ''' <summary>
    ''' Port used when the server box carries no ":port" suffix; 389 is the standard LDAP port.
    ''' </summary>
    Private _DefaultPort As Int16 = 389

    Public Property DefaultPort() As Int16
        Get
            Return _DefaultPort
        End Get
        Set(ByVal value As Int16)
            _DefaultPort = value
        End Set
    End Property

    ''' <summary>
    ''' Read from the text after the first colon of the server box, e.g. "dc1:3268" gives 3268 and
    ''' "dc1" gives DefaultPort. Int16.Parse throws on a non-numeric suffix, on one above 32767, and
    ''' on an empty one such as "dc1:".
    ''' </summary>
    Public Property Port() As Int16
        Get
            ' Called off the UI thread, the getter re-enters itself on the UI thread through
            ' Invoke and returns the captured result; Server, Username, Domain, Account, Password
            ' and CurrentCredential use the same pattern.
            If Me.InvokeRequired Then
                Dim result As Int16 = 0
                Me.Invoke(Sub() result = Me.Port)
                Return result
            Else
                If Not String.IsNullOrEmpty(txtDC.Text) AndAlso txtDC.Text.Contains(":") Then
                    Return Int16.Parse(txtDC.Text.Substring(txtDC.Text.IndexOf(":") + 1))
                Else
                    Return DefaultPort
                End If
            End If
        End Get
        Set(ByVal value As Int16)
            ' Comparing an Int16 with Nothing compares it with 0, so setting Port to 0 is ignored
            ' and the box keeps its current port.
            If value = Nothing Then
                Return
            End If

            ' Replaces any existing suffix, e.g. "dc1:389" with 636 becomes "dc1:636"; an empty
            ' box becomes ":636", so the port is kept until a host is typed or Server is set.
            If Not String.IsNullOrEmpty(txtDC.Text) Then
                If txtDC.Text.IndexOf(":") >= 0 Then
                    txtDC.Text = txtDC.Text.Substring(0, txtDC.Text.IndexOf(":")) & ":" & value.ToString
                Else
                    txtDC.Text &= ":" & value.ToString
                End If
            Else
                txtDC.Text = ":" & value.ToString
            End If
        End Set
    End Property

    ''' <summary>
    ''' Always includes a port, falling back to DefaultPort, e.g. a box holding "dc1" yields
    ''' "dc1:389".
    ''' </summary>
    Public ReadOnly Property ServerAndPort() As String
        Get
            Return Me.Server & ":" & Me.Port
        End Get
    End Property
    ''' <summary>
    ''' The host is everything before the first colon; the setter keeps any existing ":port" suffix,
    ''' so setting "dc2" on "dc1:636" gives "dc2:636".
    ''' </summary>
    Public Property Server() As String
        Get
            If Me.InvokeRequired Then
                Dim result As String = ""
                Me.Invoke(Sub() result = Me.Server)
                Return result
            Else
                If Not String.IsNullOrEmpty(txtDC.Text) AndAlso txtDC.Text.Contains(":") Then
                    Return txtDC.Text.Substring(0, txtDC.Text.IndexOf(":"))
                Else
                    Return txtDC.Text
                End If
            End If
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(txtDC.Text) AndAlso txtDC.Text.Contains(":") Then
                txtDC.Text = value & txtDC.Text.Substring(txtDC.Text.IndexOf(":"))
            Else
                txtDC.Text = value
            End If
        End Set
    End Property
    Public Property Username() As String
        Get
            If Me.InvokeRequired Then
                Dim result As String = ""
                Me.Invoke(Sub() result = Me.Username)
                Return result
            Else
                If Account.Contains("\") Then
                    Return Account.Substring(Account.IndexOf("\") + 1)
                ElseIf Account.Contains("/") Then
                    Return Account.Substring(Account.IndexOf("/") + 1)
                ElseIf Account.Contains("@") Then
                    Return Account.Substring(0, Account.IndexOf("@"))
                End If
                Return Account
            End If
        End Get
        Set(ByVal value As String)
            If Account.Contains("\") Then
                Account = Account.Substring(0, Account.IndexOf("\") + 1) & value
            ElseIf Account.Contains("/") Then
                Account = Account.Substring(0, Account.IndexOf("/") + 1) & value
            ElseIf Account.Contains("@") Then
                Account = value & Account.Substring(Account.IndexOf("@"))
            Else
                Account = value
            End If
            ' Clears the box when only a lone separator would remain, e.g. setting an empty
            ' username on "\alice".
            If Account = "\" Then Account = ""
        End Set
    End Property
    ''' <summary>
    ''' Returns the part before the backslash or slash, or after the at-sign, and an empty string
    ''' when the account has no separator.
    ''' </summary>
    Public Property Domain() As String
        Get
            If Me.InvokeRequired Then
                Dim result As String = ""
                Me.Invoke(Sub() result = Me.Domain)
                Return result
            Else
                If Account.Contains("\") Then
                    Return Account.Substring(0, Account.IndexOf("\"))
                ElseIf Account.Contains("/") Then
                    Return Account.Substring(0, Account.IndexOf("/"))
                ElseIf Account.Contains("@") Then
                    Return Account.Substring(Account.IndexOf("@") + 1)
                Else
                    Return ""
                End If
            End If
        End Get
        Set(ByVal value As String)
            If Account.Contains("\") Then
                Account = value & Account.Substring(Account.IndexOf("\"))
            ElseIf Account.Contains("/") Then
                Account = value & Account.Substring(Account.IndexOf("/"))
            ElseIf Account.Contains("@") Then
                Account = Account.Substring(0, Account.IndexOf("@") + 1) & value
            ElseIf Not String.IsNullOrEmpty(value) Then
                Account = value & "\" & Account
            Else
                Account = ""
            End If
            If Account = "\" Then Account = ""
        End Set
    End Property
    Public Property Account() As String
        Get
            If Me.InvokeRequired Then
                Dim result As String = ""
                Me.Invoke(Sub() result = txtAccount.Text)
                Return result
            Else
                Return txtAccount.Text
            End If
        End Get
        Set(ByVal value As String)
            txtAccount.Text = value
        End Set
    End Property
    Public Property Password() As String
        Get
            If Me.InvokeRequired Then
                Dim result As String = ""
                Me.Invoke(Sub() result = txtPassword.Text)
                Return result
            Else
                Return txtPassword.Text
            End If
        End Get
        Set(ByVal value As String)
            txtPassword.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Built from the raw box texts, so the server still carries any ":port" suffix and the
    ''' username any domain part; each read returns a new Connection.
    ''' </summary>
    Public ReadOnly Property CurrentCredential() As Connection
        Get
            If Me.InvokeRequired Then
                Dim result As Connection
                Me.Invoke(Sub() result = New Connection(txtDC.Text, txtAccount.Text, txtPassword.Text))
                Return result
            Else
                Return New Connection(txtDC.Text, txtAccount.Text, txtPassword.Text)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Generic one-argument delegate used to pass the caught exception through Invoke to
    ''' RaiseConnectErrorException.
    ''' </summary>
    Private Delegate Sub InvokeHandler(Of T)(ByVal data As T)

#End Region

#Region "Methods"
    ''' <summary>
    ''' Delegate matching AddServer so a worker thread can add a found host name to the drop-down
    ''' through Invoke.
    ''' </summary>
    Private Delegate Sub D_AddServer(ByVal Server As String)
    Private Sub AddServer(ByVal serverName As String)
        txtDC.ComboBoxItems.Add(serverName)
    End Sub
    ''' <summary>
    ''' Delegate matching Connect, used to start the synchronous overload on a thread-pool thread
    ''' with BeginInvoke.
    ''' </summary>
    Private Delegate Sub D_Connect(ByVal [Async] As Boolean)
    ''' <summary>
    ''' Connects to the specified Domain controller and retrieve the list of DCs in the Domain.
    ''' </summary>
    ''' <param name="Asynchronous">Set to true to perform connection in a separate thread</param>
    ''' <remarks></remarks>
    Public Sub Connect(Optional ByVal Asynchronous As Boolean = False)
        ' The busy indicator is shown and the panel disabled first, on the UI thread, whether or
        ' not the work then continues on another thread; DoEvents lets the indicator paint before
        ' a synchronous bind blocks the UI.
        If Me.InvokeRequired Then
            Me.Invoke(New ThreadStart(Sub()
                                          picWaiting.Show()
                                          grpMain.Panel.Enabled = False
                                      End Sub))
        Else
            If picWaiting.Visible = False Then
                picWaiting.Show()
            End If
            Application.DoEvents()
            grpMain.Panel.Enabled = False
        End If

        ' The asynchronous path queues Connect(False) on a thread-pool thread and returns at once;
        ' that call repeats the disabling above and takes the InvokeRequired branches below.
        If Asynchronous Then
            Dim d As New D_Connect(AddressOf Connect)
            d.BeginInvoke(False, Nothing, Nothing)
            Exit Sub
        End If

        Try
            ' An empty server or account is thrown as an exception so it reaches the caller
            ' through ConnectError and the Finally still re-enables the panel.
            If CurrentCredential.Server = "" OrElse CurrentCredential.Username = "" Then
                Throw New ArgumentNullException("Server or Username")
            End If

            ' Binding to RootDSE with Secure and ServerBind authenticates the typed account
            ' against that one server and port; the first property read forces the bind, so bad
            ' credentials or an unreachable host raise there.
            Using rootDSE As New DirectoryEntry("LDAP://" & txtDC.Text & "/RootDSE" _
                                              , txtAccount.Text, txtPassword.Text, AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind)
            Dim configurationNC As String = rootDSE.Properties("configurationNamingContext").Value
            rootDSE.Path = rootDSE.Path.Replace("RootDSE", configurationNC)
            ' Each domain controller has an nTDSDSA object under its server object in the
            ' configuration partition; that parent server object holds the dnshostname added to
            ' the list.
            Using searcher As New DirectorySearcher(rootDSE, "(objectclass=ntdsdsa)")
            If Me.InvokeRequired Then
                ' Old entries are cleared first so a reconnect does not accumulate duplicate host
                ' names.
                Me.Invoke(New ThreadStart(Sub() txtDC.ComboBoxItems.Clear()))
            Else
                txtDC.ComboBoxItems.Clear()
            End If
            Using sr As SearchResultCollection = searcher.FindAll

                For Each result As SearchResult In sr
                    Using de As DirectoryEntry = result.GetDirectoryEntry
                        Using parent As DirectoryEntry = de.Parent
                            If Me.InvokeRequired Then
                                Me.Invoke(New D_AddServer(AddressOf Me.AddServer), parent.Properties("dnshostname").Value)
                            Else
                                txtDC.ComboBoxItems.Add(parent.Properties("dnshostname").Value)
                            End If
                        End Using
                    End Using
                Next
            End Using
            End Using
            End Using
            ' The drop-down button stays hidden, as set in the constructor, until at least one
            ' controller has been found.
            If (txtDC.ComboBoxItems.Count <> 0) Then
                If Me.InvokeRequired Then
                    Me.Invoke(New ThreadStart(Sub() txtDC.ComboBox.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always))
                Else
                    txtDC.ComboBox.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Always
                End If
            End If

            ' Connected is raised on the UI thread with a fresh Connection built from the current
            ' box texts.
            If Me.InvokeRequired Then
                Me.Invoke(New ThreadStart(AddressOf Me.RaiseConnected))
            Else
                RaiseEvent Connected(New Connection(txtDC.Text, txtAccount.Text, txtPassword.Text))
            End If
        Catch ex As Exception
            If Me.InvokeRequired Then
                Me.Invoke(New InvokeHandler(Of Exception)(AddressOf Me.RaiseConnectErrorException), ex)
            Else
                RaiseEvent ConnectError(ex)
            End If
        Finally
            ' Runs on success and failure alike, hiding the busy indicator and re-enabling the
            ' panel.
            If Me.InvokeRequired Then
                Me.Invoke(New ThreadStart(Sub() Me.EnableMe()))
            Else
                EnableMe()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Invoke targets for the worker thread, so both events fire on the UI thread.
    ''' </summary>
    Private Sub RaiseConnected()
        RaiseEvent Connected(New Connection(txtDC.Text, txtAccount.Text, txtPassword.Text))
    End Sub
    Private Sub RaiseConnectErrorException(ByVal ex As Exception)
        RaiseEvent ConnectError(ex)
    End Sub

    ''' <summary>
    ''' Enables the command buttons on the control
    ''' </summary>
    ''' <param name="Enabled">Pass true to enable these controls</param>
    ''' <remarks></remarks>
    Public Sub EnableMe(Optional ByVal Enabled As Boolean = True)
        ' Passing False only disables the panel and leaves the busy indicator as it is.
        If Enabled Then
            picWaiting.Hide()
            grpMain.Panel.Enabled = True
        Else
            grpMain.Panel.Enabled = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Create a new control instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The mask character is drawn in the font set on the next line, so what appears depends on
        ' that font's glyph for it.
        txtPassword.TextBox.PasswordChar = "n"c

        txtPassword.TextBox.StateCommon.Content.Font = New Drawing.Font("Marlett", 7.5!, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point)
        txtPassword.TextBox.StateCommon.Content.Padding = New Padding(4, 2, 4, 2)

        ' The server drop-down starts without a button; Connect shows it once it has filled the
        ' list.
        txtDC.ComboBox.DropDownButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.Never
        txtDC.ComboBox.DropDownStyle = Infragistics.Win.DropDownStyle.Default

    End Sub
    ''' <summary>
    ''' Gets or sets the Server text.
    ''' </summary>
    ''' <value>New label text</value>
    ''' <returns>Label text</returns>
    ''' <remarks></remarks>
    Public Property AlternateServerNameLabel As String
        Get
            Return txtDC.Label
        End Get
        Set(ByVal value As String)
            ' An empty or Nothing value restores the default "Server" caption.
            If String.IsNullOrEmpty(value) Then
                txtDC.Label = "Server"
            Else
                txtDC.Label = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether a domain and username are required from the account field before the web request can be used.  If false, only the logged in domain is required, but no username.
    ''' </summary>
    ''' <value>True or False</value>
    ''' <returns>True or False</returns>
    ''' <remarks></remarks>
    Public Property RequireDomainAndUserForWebRequest As Boolean
#Region "Appearance"
    ''' <summary>
    ''' Default text passed to CreateHost as the intended use of the requested credentials.
    ''' </summary>
    Private _CredentialUseText As String = "Domain Admins"
    Public Property CredentialUseText As String
        Get
            Return Me._CredentialUseText
        End Get
        Set(ByVal value As String)
            Me._CredentialUseText = value
        End Set
    End Property
    Public Property AccountNullText As String
        Get
            Return Me.txtAccount.NullText
        End Get
        Set(ByVal value As String)
            Me.txtAccount.NullText = value
        End Set
    End Property
    ''' <summary>
    ''' Reading or writing BackColor goes to the group's primary background color rather than the
    ''' UserControl's own.
    ''' </summary>
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return Me.grpMain.StateCommon.Back.Color1
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.grpMain.StateCommon.Back.Color1 = Value
        End Set
    End Property

    Public Property HeaderCaption() As String
        Get
            Return Me.grpMain.ValuesPrimary.Heading
        End Get
        Set(ByVal value As String)
            Me.grpMain.ValuesPrimary.Heading = value
        End Set
    End Property

    ''' <summary>
    ''' Only the combo box inside the server field is toggled, so its label keeps its state.
    ''' </summary>
    Public Property ServerControlEnabled() As Boolean
        Get
            Return Me.txtDC.ComboBox.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.txtDC.ComboBox.Enabled = Value
        End Set
    End Property
#End Region

#Region "Field Events"
    ''' <summary>
    ''' A box holding exactly the prompt text is emptied so the prompt is never used as a host name.
    ''' </summary>
    Private Sub txtDC_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If txtDC.Text = "Connect to a DC first." Then
            txtDC.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Shared handler for the password and account boxes; server box changes do not raise
    ''' UserDataChanged.
    ''' </summary>
    Private Sub DataChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtPassword.TextChanged, txtAccount.TextChanged
        RaiseEvent UserDataChanged(sender)
    End Sub
#End Region
    ''' <summary>
    ''' Returns the control to manual entry: the toggle button gets its start caption back, the
    ''' listener is closed with any close error ignored, and the fields and cache buttons are
    ''' enabled again.
    ''' </summary>
    Private Sub DisableSourceHttpRequest()
        btnStartURL.Text = "&Request Credentials"
        If httpHost IsNot Nothing Then
            Try
                httpHost.Close()
            Catch
                'leap on grenade
            End Try
        End If

        'Disable Web Text
        txtAccount.Enabled = True
        txtPassword.Enabled = True
        txtDC.Enabled = True
        btnSaveCreds.Enabled = True
        btnSelectCreds.Enabled = True
        btnCopyURL.Hide()
        lblURL.Hide()
    End Sub
    ''' <summary>
    ''' Locks the fields and cache buttons while a listener serves the credential page. If Open
    ''' fails, the message is shown and everything is unlocked again; on success the label shows the
    ''' listener's URI and the button takes the stop caption that btnStartURL_Click tests.
    ''' </summary>
    Private Sub enableHttpRequestForSourceCreds(ByVal domainName As String, ByVal credentialUse As String)
        btnStartURL.Enabled = False
        lblURL.Text = "Please wait...setting up HTTP"
        lblURL.Show()
        'Disable Web Text
        txtAccount.Enabled = False
        txtPassword.Enabled = False
        txtDC.Enabled = False
        btnCopyURL.Enabled = False
        btnSaveCreds.Enabled = False
        btnSelectCreds.Enabled = False

        ' The username passed is only the user part of the account box, and is empty when the box
        ' holds none.
        httpHost = httpCreds.CreateHost(domainName, Me.Username, credentialUse, "Ellerix Migration Manager for Exchange", saveRequestedCreds, httpCreds)
        Try
            httpHost.Open()
        Catch ex As Exception
            KryptonMessageBox.Show(Me, ex.Message, "Error creating HTTP listener", MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtAccount.Enabled = True
            txtPassword.Enabled = True
            txtDC.Enabled = True
            btnSaveCreds.Enabled = True
            btnSelectCreds.Enabled = True
            btnStartURL.Enabled = True
            lblURL.Hide()
            Exit Sub
        End Try
        lblURL.Text = httpCreds.uri
        lblURL.AutoSize = True

        btnStartURL.Enabled = True
        btnCopyURL.Enabled = True
        btnCopyURL.Show()
        btnStartURL.Text = "&Stop Request"
    End Sub

    ''' <summary>
    ''' Listener and request object for remote credential requests; WithEvents connects CloseReady
    ''' and CredentialsReceived to the handlers below.
    ''' </summary>
    Dim WithEvents httpHost As WebServiceHost
    Dim WithEvents httpCreds As CredentialRequest

    ''' <summary>
    ''' Set per request in btnStartURL_Click and read when credentials arrive, deciding whether they
    ''' go into the local cache.
    ''' </summary>
    Dim saveRequestedCreds As Boolean
    ''' <summary>
    ''' The button works as a toggle whose caption tells whether a listener is running, so both
    ''' caption strings must stay in step with the ones set elsewhere in this class.
    ''' </summary>
    Private Sub btnStartURL_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStartURL.Click
        If btnStartURL.Text = "&Stop Request" Then
            DisableSourceHttpRequest()
            Exit Sub
        End If
        If String.IsNullOrEmpty(txtDC.Text) Then
            KryptonMessageBox.Show(Me, "You must enter a Domain Controller before you can request credentials for it.", "Domain Controller Required", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        '###Save Requested Credentials
        saveRequestedCreds = False
        Dim dcFQDN As String
        Try
            ' With RequireDomainAndUserForWebRequest the domain comes from the account field,
            ' prefixed with a dot so the later removal of everything up to the first dot leaves it
            ' whole; otherwise the server is resolved through DNS to its full host name.
            If RequireDomainAndUserForWebRequest Then
                If String.IsNullOrEmpty(Me.Domain) OrElse String.IsNullOrEmpty(Me.Username) Then
                    KryptonMessageBox.Show(Me, "The account field above must be filled in with a domain and username prior to enabling the web request feature.", "Missing account info", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                dcFQDN = "." & Me.Domain
            Else
                dcFQDN = Dns.GetHostEntry(Me.Server).HostName
            End If

            If String.IsNullOrEmpty(dcFQDN) Then
                KryptonMessageBox.Show(Me, "Could not resolve the server name to a FQDN.  Please check DNS.", "FQDN required for credential request", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' A name that still looks like a dotted IPv4 address means DNS gave no host name, and
            ' stripping its first part would not yield a domain.
            If Regex.IsMatch(dcFQDN, "[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}", RegexOptions.Compiled) Then
                KryptonMessageBox.Show(Me, "Could not resolve the server name to a FQDN.  Please check DNS.", "FQDN required for credential request", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The cache question is asked only when the save button is visible; otherwise received
            ' credentials are not cached.
            If HideSaveCredentialsButton = False AndAlso KryptonMessageBox.Show(Me, "Do you want the returned credentials to be cached locally?  Doing so will include text in the web page informing the administrator that the credentials will be saved locally.", "Cache Credentials Locally?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                saveRequestedCreds = True
            End If

            ' Drops the first label, e.g. "dc1.corp.local" becomes "corp.local" and ".corp.local"
            ' becomes "corp.local"; a name with no dot is kept whole because IndexOf returns -1.
            ' Without the domain requirement the server box is then overwritten with that domain
            ' name.
            dcFQDN = dcFQDN.Substring(dcFQDN.IndexOf(".") + 1)
            If Not RequireDomainAndUserForWebRequest Then
                txtDC.Text = dcFQDN
            End If

            enableHttpRequestForSourceCreds(dcFQDN, CredentialUseText)
        Catch ex As Exception
            KryptonMessageBox.Show(Me, "Error occurred when resolving the domain controller name. " & vbCr & ex.Message, "Failed to resolve DC using DNS.", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' CloseReady may arrive on a thread other than the UI thread, so the teardown is marshalled
    ''' through Invoke.
    ''' </summary>
    Private Sub httpCreds_CloseReady() Handles httpCreds.CloseReady
        If Me.InvokeRequired Then
            Me.Invoke(Sub() DisableSourceHttpRequest())
        Else
            DisableSourceHttpRequest()
        End If

    End Sub

    ''' <summary>
    ''' The handler re-enters itself on the UI thread before touching any box.
    ''' </summary>
    Private Sub httpCreds_CredentialsReceived(ByVal receivedUsername As String, ByVal receivedDomain As String, ByVal receivedPassword As String) Handles httpCreds.CredentialsReceived
        If Me.InvokeRequired Then
            Me.Invoke(New ThreadStart(Sub() httpCreds_CredentialsReceived(receivedUsername, receivedDomain, receivedPassword)))
            Return
        End If
        If RequireDomainAndUserForWebRequest Then
            txtAccount.Text = receivedUsername & "@" & receivedDomain
        Else
            txtAccount.Text = receivedDomain & "\" & receivedUsername
        End If
        txtPassword.Text = receivedPassword
        ' Cached entries are keyed on the current server text and always on the user@domain form,
        ' whatever format was written to the account box; an existing match only gets its password
        ' replaced.
        If saveRequestedCreds Then
            Dim creds As clsCredentials = clsCredentials.Load()

            For Each savedCred As Connection In creds
                If savedCred.Server.Equals(txtDC.Text, StringComparison.OrdinalIgnoreCase) AndAlso savedCred.Username.Equals(receivedUsername & "@" & receivedDomain, StringComparison.OrdinalIgnoreCase) Then
                    savedCred.Password = receivedPassword
                    creds.Save()
                    Exit Sub
                End If
            Next
            creds.AddCredential(receivedUsername & "@" & receivedDomain, receivedPassword, txtDC.Text)
            creds.Save()

        End If

    End Sub

    ''' <summary>
    ''' Copies the listener URI so it can be passed to whoever supplies the credentials.
    ''' </summary>
    Private Sub btnCopyURL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyURL.Click
        System.Windows.Forms.Clipboard.SetText(lblURL.Text)
    End Sub

    ''' <summary>
    ''' Process.Start on the URI opens it with the shell's default handler, normally the browser.
    ''' </summary>
    Private Sub lblURL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblURL.Click
        Process.Start(lblURL.Text)
    End Sub
End Class
