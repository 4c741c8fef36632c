' Dialog that lets the user pick a mailbox store through the embedded AD storage group browser.
' The caller sets the connection properties (DomainController, TargetVersion, LdapPort, Domain,
' UserName, Password) before showing the form, because Load passes them to the browser. The
' browser's SelectionMade event copies its selection into Store, Group, MailStore, Server and
' Exserver and ends the dialog with OK. Its UserCanceled event ends the dialog with Cancel.
Option Explicit On 
Imports Ellerix.Migration.Staging

Public Class FormStorageBrowse

    Dim oStartingPath As String = String.Empty
    Dim FormInitialized As Boolean = False
    Dim SelectedObjectDN As String
    Dim AllowContainerSelection As Boolean = False

    Dim oDomainController As String = String.Empty
    Dim oDomain As String = String.Empty
    Dim oLDAPPort As Integer
    Dim oUserName As String = String.Empty
    Dim oPassword As String = String.Empty

    Private oStore As EXStore
    Private oServer As String
    Private oGroup As String
    Private oMailStore As String
    ''' <summary>
    ''' Stays Nothing until a selection succeeds, so callers should read it only after an OK result.
    ''' </summary>
    Private _Exserver As EXServerInfo = Nothing

    Private _targetVersion As String

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    Public ReadOnly Property Exserver() As EXServerInfo
        Get
            Return _Exserver
        End Get
    End Property

    Public Property TargetVersion() As String
        Get
            Return _targetVersion
        End Get
        Set(ByVal value As String)
            _targetVersion = value
        End Set
    End Property

    Public Property Store() As EXStore
        Get
            Return oStore
        End Get
        Set(ByVal value As EXStore)
            oStore = value
        End Set
    End Property

    Public Property Server() As String
        Get
            Return oServer
        End Get
        Set(ByVal value As String)
            oServer = value
        End Set
    End Property

    Public Property Group() As String
        Get
            Return oGroup
        End Get
        Set(ByVal value As String)
            oGroup = value
        End Set
    End Property

    Public Property MailStore() As String
        Get
            Return oMailStore
        End Get
        Set(ByVal value As String)
            oMailStore = value
        End Set
    End Property

    Public Property DomainController() As String
        Get
            Return oDomainController
        End Get
        Set(ByVal Value As String)
            oDomainController = Value
        End Set
    End Property

    Public Property Domain() As String
        Get
            Return oDomain
        End Get
        Set(ByVal Value As String)
            oDomain = Value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return oUserName
        End Get
        Set(ByVal Value As String)
            oUserName = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return oPassword
        End Get
        Set(ByVal value As String)
            oPassword = value
        End Set
    End Property

    ''' <summary>
    ''' The port is stored as an Integer and exposed as text. The getter returns "0" when the port
    ''' was never set. The setter throws for text that is not numeric, including an empty string.
    ''' </summary>
    Public Property LdapPort() As String
        Get
            Return CStr(oLDAPPort)
        End Get
        Set(ByVal value As String)
            oLDAPPort = CInt(value)
        End Set
    End Property

    Private Sub FormStorageBrowse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The flag makes the browser initialize only once, even if Load fires again.
        If FormInitialized = False Then

            Try

                ' Arguments go in the browser's order: controller, target version, port, domain,
                ' user name and password. The port makes a round trip from Integer to String and
                ' back.
                Me.EllerixADStorageGroupBrowser1.InitializeBrowser(DomainController, _targetVersion, CInt(LdapPort), Domain, UserName, Password)

            Catch ex As Exception

                MsgBox(ex.Message.ToString)
                ' Setting DialogResult on a modal form closes it, so an initialization failure
                ' ends the dialog as canceled. The flag below is still set.
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

            End Try

            FormInitialized = True

        End If
    End Sub

    Private Sub EllerixADStorageGroupBrowser1_SelectionMade() Handles EllerixADStorageGroupBrowser1.SelectionMade

        Try

            ' If any of these reads throws, the fields assigned before it keep their new values
            ' and the dialog stays open after the beep.
            Me.oStore = Me.EllerixADStorageGroupBrowser1.SelectedMailboxStore
            Me.oGroup = Me.EllerixADStorageGroupBrowser1.SelectedGroup
            Me.oMailStore = Me.EllerixADStorageGroupBrowser1.SelectedStore
            Me.oServer = Me.EllerixADStorageGroupBrowser1.SelectedServer
            _Exserver = Me.EllerixADStorageGroupBrowser1.ExServerInfo()

            ' OK is set only after every value has been captured, so an OK result means all five
            ' selection values were read.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception

            Beep()
        End Try
    End Sub

    Private Sub EllerixADStorageGroupBrowser1_UserCanceled() Handles EllerixADStorageGroupBrowser1.UserCanceled

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
