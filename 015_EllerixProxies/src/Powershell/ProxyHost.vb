Imports System.Globalization
Imports System.Management.Automation
Imports System.Management.Automation.Host

Namespace Powershell

    ''' <summary>
    ''' The host of the proxy's local runspaces. It has no console: nothing is shown or asked, and
    ''' a runspace that wants to leave or nest a prompt is ignored.
    ''' </summary>
    Public Class ProxyHost
        Inherits PSHost

        Private ReadOnly _instanceId As Guid = Guid.NewGuid()

        ''' <summary>
        ''' The session's credential goes to New-PSSession itself, so the host never has to ask for it.
        ''' </summary>
        Public Sub New(ByVal credential As PSCredential)
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "PowershellProxy"
            End Get
        End Property

        Public Overrides ReadOnly Property Version As Version
            Get
                Return GetType(ProxyHost).Assembly.GetName().Version
            End Get
        End Property

        Public Overrides ReadOnly Property InstanceId As Guid
            Get
                Return _instanceId
            End Get
        End Property

        Public Overrides ReadOnly Property UI As PSHostUserInterface
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property CurrentCulture As CultureInfo
            Get
                Return CultureInfo.CurrentCulture
            End Get
        End Property

        Public Overrides ReadOnly Property CurrentUICulture As CultureInfo
            Get
                Return CultureInfo.CurrentUICulture
            End Get
        End Property

        Public Overrides Sub SetShouldExit(ByVal exitCode As Integer)
        End Sub

        Public Overrides Sub EnterNestedPrompt()
        End Sub

        Public Overrides Sub ExitNestedPrompt()
        End Sub

        Public Overrides Sub NotifyBeginApplication()
        End Sub

        Public Overrides Sub NotifyEndApplication()
        End Sub
    End Class
End Namespace
