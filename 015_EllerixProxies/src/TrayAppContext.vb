Imports System.Runtime.InteropServices
Imports System.Management.Automation


''' <summary>
''' Owns the tray icon and its context menu. All proxy work is left to handlers of the events below.
''' </summary>
Public Class TrayAppContext
    Inherits ApplicationContext

    Private WithEvents _trayIcon As NotifyIcon
    Private WithEvents _menuExit As ToolStripItem
    Private WithEvents _menuViewLogs As ToolStripItem
    Private WithEvents _menuTotalConnections As ToolStripItem
    Private WithEvents _menuEnableCmdletLogging As ToolStripItem
    Private WithEvents _menuRunScript As ToolStripItem
    Private WithEvents _menuStrip As ContextMenuStrip
    ''' <summary>
    ''' The tray thread's context (the menu strip, its first control, installs it): the icon is drawn there, and
    ''' the mailslot and method threads that change it are marshalled onto it.
    ''' </summary>
    Private _trayThread As Threading.SynchronizationContext


    ''' <summary>
    ''' Raised when a user has selected the 'exit' menu option.
    ''' </summary>
    ''' <remarks>Handlers can set the value of 'ignoreRequest' to
    ''' true in order to abort the shutdown request.</remarks>
    Public Event ShutdownRequested(ByRef ignoreRequest As Boolean)
    ''' <summary>
    ''' Raised when the appcontext tries to view the proxy logs.
    ''' </summary>
    ''' <remarks>There is no exit criteria to this method.</remarks>
    Public Event ViewLogsRequested()
    ''' <summary>
    ''' Raised to get the current number of total connections.
    ''' </summary>
    ''' <remarks>Connection counts are indicative of cumulative ps proxy sessions.
    ''' It is not a concurrent value.</remarks>
    Public Event TotalConnectionsRequested(ByRef connectionCount As Int32)
    ''' <summary>
    ''' Gets or sets a value which indicates if command logging is enabled.
    ''' </summary>
    ''' <param name="IsEnabled">A boolean ByRef parameter indicating if this properti is enabled or not.</param>
    ''' <remarks>Ideally, the setting will be retrieved from a global (flat file) config store and cached with a time expiration.</remarks>
    Public Event EnableCmdletLoggingRequested(ByRef IsEnabled As Boolean)


    Public Sub New()
        ' Items appear in the order they are added, with Shutdown first.
        _menuStrip = New ContextMenuStrip()
        _trayThread = Threading.SynchronizationContext.Current
        _menuExit = _menuStrip.Items.Add("Shutdown Proxy")
        AddHandler _menuExit.Click, Sub(s, e) ShutdownProxy()
        _menuViewLogs = _menuStrip.Items.Add("View Proxy Logs")
        AddHandler _menuViewLogs.Click, Sub(s, e) ViewProxyLogs()
        _menuEnableCmdletLogging = _menuStrip.Items.Add("Enable CmdLet Logging")
        _menuEnableCmdletLogging.Image = My.Resources.unchecked_16
        _menuRunScript = _menuStrip.Items.Add("Show interactive console")
        _menuRunScript.Visible = False
        _menuTotalConnections = _menuStrip.Items.Add("Total Connections: ")
        ' Disabled so the item is display-only. Its text is refreshed each time the menu opens.
        _menuTotalConnections.Enabled() = False

        _trayIcon = New NotifyIcon()
        _trayIcon.ContextMenuStrip = _menuStrip
        _trayIcon.Icon = My.Resources.powershell_gray
        _trayIcon.Text = "Ellerix Powershell Proxy"
        _trayIcon.Visible = True

    End Sub

    Public Sub SetIconRed()
        _trayThread.Post(Sub(state) _trayIcon.Icon = My.Resources.powershell_red, Nothing)
    End Sub

    Public Sub SetIconGray()
        _trayThread.Post(Sub(state) _trayIcon.Icon = My.Resources.powershell_gray, Nothing)
    End Sub

    Public Sub SetIconBlue()
        _trayThread.Post(Sub(state) _trayIcon.Icon = My.Resources.powershell_blue, Nothing)
    End Sub

    Public Sub SetIconGreen()
        _trayThread.Post(Sub(state) _trayIcon.Icon = My.Resources.powershell_green, Nothing)
    End Sub


    Public Sub ShutdownProxy()
        Dim ignoreRequest As Boolean = False

        ' The icon is hidden before handlers run, so it disappears while shutdown proceeds. It is
        ' shown again if any handler sets ignoreRequest. With no handler attached, the request is
        ' never ignored.
        _trayIcon.Visible = False
        RaiseEvent ShutdownRequested(ignoreRequest)
        If (ignoreRequest) Then
            _trayIcon.Visible = True
        Else
            ' Clearing the icon and pumping messages before Dispose lets the shell remove the tray
            ' entry instead of leaving a stale icon behind.
            _trayIcon.Icon = Nothing
            Application.DoEvents()
            _trayIcon.Dispose()
        End If
    End Sub

    Public Sub ViewProxyLogs()
        RaiseEvent ViewLogsRequested()
    End Sub


    Protected Overrides Sub OnMainFormClosed(sender As Object, e As EventArgs)
        MyBase.OnMainFormClosed(sender, e)
    End Sub
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If _trayIcon IsNot Nothing Then _trayIcon.Dispose()
            If _menuStrip IsNot Nothing Then _menuStrip.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub AppContext_ThreadExit(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ThreadExit
        If _trayIcon IsNot Nothing Then _trayIcon.Dispose()
        If _menuStrip IsNot Nothing Then _menuStrip.Dispose()

    End Sub

    Private Sub _menuStrip_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles _menuStrip.Opening
        Dim cnt As Int32 = 0
        ' The count is asked for again on every open. With no handler attached it reads 0.
        RaiseEvent TotalConnectionsRequested(cnt)

        _menuTotalConnections.Text() = "Total Connections: " & cnt
    End Sub


    Private Sub _menuEnableCmdletLogging_Click(sender As Object, e As EventArgs) Handles _menuEnableCmdletLogging.Click
        Dim enabled As Boolean = False
        ' The image shows whatever value the handlers leave in enabled. With no handler attached
        ' it always shows unchecked.
        RaiseEvent EnableCmdletLoggingRequested(enabled)

        If enabled Then
            _menuEnableCmdletLogging.Image = My.Resources.checkbox_checked
        Else
            _menuEnableCmdletLogging.Image = My.Resources.unchecked_16
        End If
    End Sub



    Private Sub _menuRunScript_Click(sender As Object, e As EventArgs) Handles _menuRunScript.Click
        Dim command = InputBox("", "Enter a powershell script or command", "")
        If Not String.IsNullOrEmpty(command) Then
        End If
    End Sub




    Private Declare Ansi Function GetKeyboardState Lib "user32" (ByVal keyState As Byte()) As Boolean

End Class
