' Drives a step-by-step wizard whose tabs are numbered by each tab's Tag. The steps are: connect
' to a target Exchange organization, pick contacts, scan them, choose a container, then start the
' conversion on a background worker. The Next handler checks the current step before it advances,
' and most failures leave the user on the same tab. The connected organization object and the
' selected contacts are shared between steps. Reconnecting throws both away. Closing is refused
' while a scan or conversion flag is set, and the remote shell is disposed when the form does
' close.
Imports System.DirectoryServices

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmAdClean
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays Nothing until the connection step builds it. Its remote shell is disposed when the
    ''' user reconnects on tab 1 and when the form closes.
    ''' </summary>
    Private _TargetOrg As Ellerix.Migration.Staging.EXOrgInfo = Nothing
    ''' <summary>
    ''' Selected contacts keyed by Guid. The Next check on tab 2 needs at least one entry, and the
    ''' start prompt on tab 4 reports how many there are.
    ''' </summary>
    Private _SelectedItems As New Dictionary(Of Guid, ContactSelection)

    ''' <summary>
    ''' Set False on load and switched to True only for the instant the Next and Back handlers
    ''' assign SelectedTab themselves.
    ''' </summary>
    Private AllowTabChange As Boolean = True
    Private sortColumn As Integer = -1
    ''' <summary>
    ''' While True, the closing handler refuses to let the form close.
    ''' </summary>
    Public Scanning As Boolean = False
    Dim targetGc As DirectoryEntry = Nothing
    ''' <summary>
    ''' Leaving the scan tab (Tag 3) is blocked until this is True.
    ''' </summary>
    Dim _ScanRunOnce As Boolean = False

    ''' <summary>
    ''' While True, closing is refused with a conversion-running message.
    ''' </summary>
    Private _IsMigrating As Boolean = False
    Private _LogFile As String = String.Empty
    Private sortColumnLV2 As Integer = -1

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkMigProxys As System.Windows.Forms.CheckBox

    Friend WithEvents chkReAddAllGroups As System.Windows.Forms.CheckBox

    Friend WithEvents chkuseRUS As System.Windows.Forms.CheckBox

    Friend WithEvents chkpreservehidefromab As System.Windows.Forms.CheckBox

    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl

    Friend WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup

    Friend WithEvents cmdCancel As System.Windows.Forms.Button

    Friend WithEvents lblCurrentStatus As System.Windows.Forms.Label

    Friend WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel

    Friend WithEvents lblCurrentObjectName As ComponentFactory.Krypton.Toolkit.KryptonLabel

    Friend WithEvents KryptonHeader2 As ComponentFactory.Krypton.Toolkit.KryptonHeader

    Friend WithEvents ProgressBar As Infragistics.Win.UltraWinProgressBar.UltraProgressBar

    Friend WithEvents lblTotalFailed As ComponentFactory.Krypton.Toolkit.KryptonLabel

    Friend WithEvents lblTotalCompleted As ComponentFactory.Krypton.Toolkit.KryptonLabel

    Friend WithEvents lblTotalContacts As ComponentFactory.Krypton.Toolkit.KryptonLabel

    ''' <summary>
    ''' Started only from tab 4 of the Next handler, after the user confirms the conversion.
    ''' </summary>
    Friend WithEvents BGWMigrate As System.ComponentModel.BackgroundWorker

    Friend WithEvents CmdViewLog As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub


#Region "Form Code"
    ''' <summary>
    ''' The checks run in a fixed order: scan running, conversion running, then the user's
    ''' confirmation. Any of them cancels the close. The remote shell is disposed only after all of
    ''' them pass, so a cancelled close keeps the live connection.
    ''' </summary>
    Private Sub FrmAdClean_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Check if scan running 

        If Scanning = True Then
            MsgBox("A scan is in progress, please stop the scan before trying to close the application.", MsgBoxStyle.Exclamation, "Scan running")
            e.Cancel = True
            Exit Sub
        End If

        'Check if conversion running
        If _IsMigrating = True Then
            MsgBox("A conversion is in progress, please Cancel the conversion before trying to close the application.", MsgBoxStyle.Exclamation, "Conversion running")
            e.Cancel = True
            Exit Sub
        End If

        If MsgBox("Are you sure you would like to close the application?", MsgBoxStyle.YesNo, "Confirm Close..") = MsgBoxResult.No Then
            e.Cancel = True
            Exit Sub
        End If

        If _TargetOrg IsNot Nothing Then
            If _TargetOrg.ExchangePowerShell IsNot Nothing Then
                ' Only an organization that has a shell is cleared here. One without a shell is
                ' left assigned.
                _TargetOrg.ExchangePowerShell.dispose()
                _TargetOrg = Nothing
            End If
        End If

    End Sub


    Private Sub FrmAdClean_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AllowTabChange = False

    End Sub


    ''' <summary>
    ''' Reads the step from the selected tab's Tag, runs that step's checks, then advances one tab
    ''' if CanMoveNext is still True. Every Exit Sub path leaves the tab unchanged. The Tag must
    ''' convert to Integer, or CType throws.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' The button doubles as Close when its caption has been changed to "&Close".
        If cmdNext.Text = "&Close" Then
            Me.Close()
            Exit Sub
        End If

        Dim CurrentTab As Integer = CType(UltraTab1.SelectedTab.Tag, Integer)
        Dim CanMoveNext As Boolean = True
        'Raise the back button as it should be available now.
        cmdNext.Enabled = True
        CmdBack.Enabled = True

        'If we are moving off of the connection tab, which creates the Target org object, check that all is good before moving next.
        Select Case CurrentTab
            Case 1 'Check the target connection information before moving next.
                ' Reconnecting must discard the old shell and all earlier selections, because they
                ' belong to the previous organization.
                If _TargetOrg IsNot Nothing AndAlso _TargetOrg.ExchangePowerShell IsNot Nothing Then _TargetOrg.ExchangePowerShell.dispose()
                _TargetOrg = Nothing 'Clear the _TargetOrg Var in case someone is changing the information they provided already without restarting the application.  If someone tries this then we MUST dump the prior selections.
                _SelectedItems.Clear()
                ListView1.Items.Clear()

                ' Only exactly empty text is rejected; whitespace passes. The password box is not
                ' checked.
                If Me.txtTarget_DC.Text = String.Empty Then
                    MsgBox("The Target DC name cannot be empty", MsgBoxStyle.Exclamation, "Missing value")
                    Exit Sub
                End If

                If Me.txtTarget_Domain.Text = String.Empty Then
                    MsgBox("The Target Domain name cannot be empty", MsgBoxStyle.Exclamation, "Missing value")
                    Exit Sub
                End If

                If Me.txtTarget_UserName.Text = String.Empty Then
                    MsgBox("The Target UserName name cannot be empty", MsgBoxStyle.Exclamation, "Missing value")
                    Exit Sub
                End If


                ' The Finally block restores this cursor and hides the checking label on every
                ' path, including the Exit Sub calls inside the Try.
                Dim origncursor As Cursor = Cursor.Current
                Try
                    Me.lblTargetChecks.Visible = True
                    Cursor.Current = Cursors.WaitCursor
                    ' Repaints now so the checking label and wait cursor show before the blocking
                    ' connection call.
                    Me.Refresh()

                    ' The LDAP port control's value goes through its string form and CInt. A value
                    ' that cannot convert throws and lands in the outer Catch. If this call
                    ' returns Nothing, reading ExchangeVersionString throws there too.
                    _TargetOrg = Ellerix.Migration.Staging.Logic.GetExchangeOrgInfoFromForest(Me.txtTarget_DC.Text, CInt(Me.TxtTaget_LDAP.Value.ToString), Me.txtTarget_Domain.Text, Me.txtTarget_UserName.Text, Me.txtTarget_password.Text)

                    ' Only the exact strings "2010", "2013", "2016" and "2019" are accepted. Any
                    ' other version string falls to Case Else and blocks moving next.
                    Select Case _TargetOrg.ExchangeVersionString
                        Case "2010", "2013", "2016", "2019"
                            'now we start a remote shell for the functions to run against the target Exchange server.
                            Dim NewRunspace As Object = Nothing
                            Try

                                ' Held as Object, so the GetServers and dispose calls below are
                                ' late-bound.
                                NewRunspace = DoGetExchange2010PowerShell(_TargetOrg.Creds, _TargetOrg)

                                If NewRunspace IsNot Nothing Then
                                    Dim testupdate As String = String.Empty
                                    ' The call receives testupdate as an argument. The check below
                                    ' treats any non-empty text left in it as a missing role-group
                                    ' membership, and the new shell is then disposed.
                                    NewRunspace.GetServers(testupdate)
                                    If testupdate <> String.Empty Then
                                        MsgBox("A remote Powershell instance was created, however, the user provided is not a member of the Recipient Management roll group. Please add the user to the group and try again.", MsgBoxStyle.Exclamation, "Missing role group")
                                        CanMoveNext = False
                                        NewRunspace.dispose()
                                        Exit Sub
                                    End If
                                Else
                                    MsgBox("Could not get remote Exchange PowerShell instance. Make sure the user provided has rights to open a Remote PowerShell instance and try again.", MsgBoxStyle.Critical, "Can't get remote PowerShell instance.")
                                    CanMoveNext = False
                                    Exit Sub
                                End If
                                ' The shell is stored on the organization only after the test call
                                ' passes, so a failed test never leaves a half-checked shell
                                ' attached.
                                Me._TargetOrg.ExchangePowerShell = NewRunspace
                            Catch ex As Exception
                                ' Errors from dispose are swallowed so the user sees the original
                                ' connection error.
                                Try
                                    If NewRunspace IsNot Nothing Then NewRunspace.dispose()
                                    NewRunspace = Nothing
                                Catch ex2 As Exception

                                End Try

                                MsgBox("Could not get remote Exchange PowerShell instance. The error was:  " & ex.ToString, MsgBoxStyle.Critical, "Can't get remote PowerShell instance.")
                                CanMoveNext = False
                                Exit Sub
                            End Try

                        Case Else
                            MsgBox("The target Exchange Org '" & Me._TargetOrg.Name & "' is not Exchange 2010, 2013, 2016, or 2019. This tool requires the target Exchange version to be Exchange 2010/2013/2016/2019 in order to continue.", MsgBoxStyle.Exclamation, "Target not correct Exchange version")
                            Exit Sub
                    End Select

                Catch ex As Exception
                    ' The exception message becomes the dialog title, and the body gives a generic
                    ' credentials hint.
                    MsgBox("Could not connect using the target credentials and server provided. Please make sure the username, domain, and password as correct and try again.", MsgBoxStyle.Exclamation, ex.Message)
                    CanMoveNext = False
                Finally
                    Me.lblTargetChecks.Visible = False
                    Cursor.Current = origncursor
                End Try
            ' Rebuilds the scan list from the current selection on the way to the scan tab.
            Case 2 'We are on the select object to migrate tab.  Make sure we have at least one object selected.
                If _SelectedItems.Count = 0 Then
                    MsgBox("You must have a least one object selected in order to move next.", MsgBoxStyle.Exclamation, "Nothing selected")
                    CanMoveNext = False
                    Exit Sub
                End If
                'Next, populate the objects for review during scan / change.
                RefreshScanListview()


            Case 3 'If we are moving off of the scan tab, then make sure the scan was run and that there are no items with issues or pending.
                If _ScanRunOnce = False Then
                    MsgBox("You must run the Scan for Issues at least once prior to moving next.", MsgBoxStyle.Exclamation, "Scan not completed")
                    CanMoveNext = False
                    Exit Sub
                Else
                    ' Both the issue count and the pending count must be zero. No Exit Sub is
                    ' needed because CanMoveNext alone stops the advance.
                    If DoScanCounts.HaveIssue <> 0 OrElse DoScanCounts.Pending <> 0 Then
                        MsgBox("You cannot move next while you have pending items or unresolved issues. Please resolve all issues or remove objects from the list in order to continue.", MsgBoxStyle.Exclamation, "All items not in a ready state")
                        CanMoveNext = False
                    End If
                End If

            ' An empty container path or a No answer exits without advancing. After the worker
            ' starts, CanMoveNext is still True, so the wizard moves to tab 5 while the conversion
            ' runs with both buttons disabled.
            Case 4 'We are on the config objects tab.  We must have a container to put all the new objects into.
                If txttargetLDAPPAth.Text = String.Empty Then
                    MsgBox("You must provide a container for all new objects to be created.", MsgBoxStyle.Exclamation, "Missing container")
                    Exit Sub
                End If

                If MsgBox("Are you sure you would like to start the conversion of the " & _SelectedItems.Count & " selected contacts now?", MsgBoxStyle.YesNo, "Confirm Start") = MsgBoxResult.No Then
                    Exit Sub
                End If

                'ok, kick off the convert process on another thread.
                CmdBack.Enabled = False
                cmdNext.Enabled = False
                BGWMigrate.RunWorkerAsync()

            ' The first tab has no checks and always advances.
            Case 0

        End Select

        'If need be, Move the ultra tab along.
        If CanMoveNext = True Then
            'Are we on the last tab?
            If CurrentTab + 1 < 8 Then
                ' The flag brackets the assignment so only this code path may change the tab.
                AllowTabChange = True
                UltraTab1.SelectedTab = UltraTab1.Tabs(CurrentTab + 1)
                AllowTabChange = False
            Else
                Beep()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates ten contacts through the remote shell, named "Test Contact 1" to "Test Contact 10"
    ''' with matching addresses. It needs _TargetOrg and its shell to be set, or the call throws.
    ''' </summary>
    Private Sub MakeTestContacts()
        For cnt = 1 To 10
            Dim dn As String = String.Empty
            _TargetOrg.ExchangePowerShell.NewMailContact("Test Contact " & cnt.ToString, "TestContact" & cnt.ToString & "@sample.com", "TestContact" & cnt.ToString, dn)
        Next
    End Sub


    ''' <summary>
    ''' Moves back one tab and disables Back on reaching the first tab. For example, from Tag 1 it
    ''' goes to Tag 0 and disables the button. At Tag 0 it only disables.
    ''' </summary>
    Private Sub CmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBack.Click
        Dim CurrentTab As Integer = CType(UltraTab1.SelectedTab.Tag, Integer)
        If CurrentTab > 0 Then
            'Move the ultra tab along.
            AllowTabChange = True
            UltraTab1.SelectedTab = UltraTab1.Tabs(CurrentTab - 1)
            AllowTabChange = False
            If CurrentTab - 1 <= 0 Then
                CmdBack.Enabled = False
            End If
        Else
            CmdBack.Enabled = False
        End If

    End Sub


#End Region


End Class
