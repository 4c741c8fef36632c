Imports System.ServiceModel
Imports System.ServiceModel.Web
Imports System.Runtime.Serialization.Json
Imports System.Text.RegularExpressions
Imports System.Net
Imports SimpleWeb
Public Class frmNewCreds
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public ReadOnly Property Username As String
        Get
            Return ConnectionEditor1.Username
        End Get

    End Property

    Public ReadOnly Property Password As String
        Get
            Return ConnectionEditor1.Password
        End Get

    End Property

    Public ReadOnly Property Server As String
        Get
            Return ConnectionEditor1.Server
        End Get

    End Property

    Public Property ShowSaveAndUse As Boolean
        Get
            Return btnSave.Visible
        End Get
        Set(value As Boolean)
            btnSave.Visible = value
        End Set
    End Property

    Public Property CredentialUseText As String = "Domain Admins"

    Public Property ShowUse As Boolean
        Get
            Return btnOk.Visible
        End Get
        Set(value As Boolean)
            btnOk.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Clears the editor before hiding so the Username, Password and Server properties return empty
    ''' strings to the caller after a cancel. Any running HTTP listener is also shut down. The form
    ''' is hidden rather than closed, so the caller can still read its properties.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ConnectionEditor1.Username = ""
        ConnectionEditor1.Password = ""
        ConnectionEditor1.Server = ""
        Me.DisableSourceHttpRequest()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Stops any HTTP listener, then loads the credential store. If an entry has the same server
    ''' and username, ignoring case, only its password is replaced. Otherwise a new entry is added.
    ''' The store is saved on both paths.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Me.DisableSourceHttpRequest()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Try
            ' The form is disabled while the store is loaded and saved. The Finally block
            ' re-enables it on every path, including the early Exit Sub after an update.
            Me.Enabled = False
            'Try To Save Credentials
            Dim credential As clsCredentials = clsCredentials.Load
            For Each creds As Connection In credential
                If creds.Server.Equals(Me.ConnectionEditor1.Server, StringComparison.OrdinalIgnoreCase) AndAlso creds.Username.Equals(Me.ConnectionEditor1.Username, StringComparison.OrdinalIgnoreCase) Then
                    creds.Password = Me.ConnectionEditor1.Password
                    credential.Save()
                    Exit Sub
                End If
            Next
            credential.AddCredential(Me.ConnectionEditor1.Username, Me.ConnectionEditor1.Password, Me.ConnectionEditor1.Server)
            credential.Save()
        Finally
            Me.Enabled = True
        End Try
       
        Me.Hide()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Locks the editor and the buttons while a web host is built and opened for this domain. If
    ''' Open throws, the error is shown and the controls are restored, but Copy URL stays disabled.
    ''' On success, btnURL displays httpCreds.uri and Copy URL is enabled.
    ''' </summary>
    Private Sub enableHttpRequestForCreds(ByVal domain As String, ByVal credentialUse As String)
        Me.btnURL.Visible = True
        Me.btnURL.Text = "Please wait...setting up HTTP"
        Me.ConnectionEditor1.Enabled = False
        Me.btnSave.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[False]
        Me.btnOk.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[False]
        Me.btnCopyURL.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[False]
        ' saveRequestedCreds is passed here, so the Yes/No answer from btnStartWeb_Click must be
        ' set before this call.
        Me.httpHost = CredentialRequest.CreateHost(domain, "", credentialUse, "Ellerix Migration Manager for Exchange", Me.saveRequestedCreds, Me.httpCreds)
        Try
            Me.httpHost.Open()
        Catch ex As Exception
            ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, ex.Message, "Error creating HTTP listener", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.ConnectionEditor1.Enabled = True
            Me.btnSave.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[True]
            Me.btnOk.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[True]
            Me.btnURL.Visible = False
            Exit Sub
        End Try
        Me.btnURL.Text = Me.httpCreds.uri
        Me.btnCopyURL.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[True]
        Me.btnURL.Visible = True
    End Sub

    ''' <summary>
    ''' WithEvents lets the CloseReady and CredentialsReceived handlers below attach to whatever
    ''' CredentialRequest is assigned here.
    ''' </summary>
    Private WithEvents httpHost As WebServiceHost
    Private WithEvents httpCreds As CredentialRequest
    ''' <summary>
    ''' Resets the form to its non-listening state and closes the host if one exists. Errors from
    ''' Close are ignored so the rest of the reset still runs. It can be called repeatedly: cancel,
    ''' save, the toggle and CloseReady all use it.
    ''' </summary>
    Private Sub DisableSourceHttpRequest()
        ' Checked is the state that btnStartWeb_Click treats as "stop listening".
        Me.btnStartWeb.Checked = ComponentFactory.Krypton.Toolkit.ButtonCheckState.Checked
        Me.btnSave.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[True]
        Me.btnOk.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[True]
        If Not Me.httpHost Is Nothing Then
            Try
                Me.httpHost.Close()
            Catch ex As Exception

            End Try
        End If

        Me.ConnectionEditor1.Enabled = True
        Me.btnCopyURL.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.[False]
        Me.btnURL.Visible = False
    End Sub
    ''' <summary>
    ''' Cleared at the start of each request and set only by a Yes answer. CredentialsReceived reads
    ''' it to decide whether to cache the returned credentials.
    ''' </summary>
    Dim saveRequestedCreds As Boolean
    ''' <summary>
    ''' When the toggle is not Checked, this starts a request. It requires a server name, resolves
    ''' it through DNS, asks whether to cache the result, then opens the listener for the server's
    ''' domain.
    ''' </summary>
    Private Sub btnStartWeb_Click(sender As Object, e As EventArgs) Handles btnStartWeb.Click
        If Me.btnStartWeb.Checked = ComponentFactory.Krypton.Toolkit.ButtonCheckState.Checked Then
            Me.DisableSourceHttpRequest()
            Exit Sub
        End If

        If String.IsNullOrEmpty(Me.ConnectionEditor1.txtDC.Text) Then
            ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "You must enter a server name before you can request credentials for it.", "Server Name Required", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.DisableSourceHttpRequest()
            Exit Sub
        End If

        saveRequestedCreds = False
        Try
            ' The HostName from DNS is used as the fully qualified name of the server.
            Dim fqdn As String = System.Net.Dns.GetHostEntry(Me.ConnectionEditor1.txtDC.Text).HostName
            If String.IsNullOrEmpty(fqdn) Then
                ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "Could not resolve the server name to a FQDN.  Please check DNS.", "FQDN required for credential request", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' If the host name contains an IPv4-like dotted quad anywhere, DNS is treated as
            ' having given no real name. The pattern is not anchored.
            If Regex.IsMatch(fqdn, "[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}", RegexOptions.Compiled) Then
                ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "Could not resolve the server name to a FQDN.  Please check DNS.", "FQDN required for credential request", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "Do you want the returned credentials to be cached locally?  Doing so will include text in the web page informing the administrator that the credentials will be saved locally.", "Cache Credentials Locally?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                saveRequestedCreds = True
            End If

            ' The resolved name replaces what the user typed, so later cache lookups use the full
            ' name.
            Me.ConnectionEditor1.txtDC.Text = fqdn
            ' Drops the first label to get the domain: "dc1.ad.local" becomes "ad.local". With no
            ' dot, IndexOf returns -1, so Substring(0) keeps the whole name.
            fqdn = fqdn.Substring(fqdn.IndexOf(".") + 1)
            enableHttpRequestForCreds(fqdn, Me.CredentialUseText)
        Catch ex As Exception
            ' Chr(13) puts the exception text on its own line below the summary.
            ComponentFactory.Krypton.Toolkit.KryptonMessageBox.Show(Me, "Error occurred when resolving the domain controller name. " & Chr(13) & ex.Message, "Failed to resolve DC using DNS.", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

    End Sub

    Private Sub btnCopyURL_Click(sender As Object, e As EventArgs) Handles btnCopyURL.Click
        Clipboard.SetText(Me.btnURL.Text)
    End Sub

    ''' <summary>
    ''' The event may arrive on a non-UI thread. Invoke runs the reset on the form's thread.
    ''' </summary>
    Private Sub httpCreds_CloseReady() Handles httpCreds.CloseReady
        If Me.InvokeRequired Then
            Me.Invoke(Sub() DisableSourceHttpRequest())
            Exit Sub
        End If

        Me.DisableSourceHttpRequest()
    End Sub

    Private Sub httpCreds_CredentialsReceived(ByVal username As String, domain As String, password As String) Handles httpCreds.CredentialsReceived
        If Me.InvokeRequired Then
            Me.Invoke(Sub() httpCreds_CredentialsReceived(username, domain, password))
            Exit Sub
        End If

        Me.ConnectionEditor1.txtAccount.Text = domain & "\" & username
        Me.ConnectionEditor1.txtPassword.Text = password
        Me.ConnectionEditor1.Enabled = True
        If Me.saveRequestedCreds Then
            Dim credential As clsCredentials = clsCredentials.Load
            For Each creds As Connection In credential
                If creds.Server.Equals(Me.ConnectionEditor1.txtDC.Text, StringComparison.OrdinalIgnoreCase) AndAlso creds.Username.Equals(username & "@" & domain, StringComparison.OrdinalIgnoreCase) Then
                    creds.Password = password
                    credential.Save()
                    Exit Sub
                End If
            Next
            credential.AddCredential(username & "@" & domain, password, Me.ConnectionEditor1.txtDC.Text)
            credential.Save()
        End If

    End Sub
End Class
