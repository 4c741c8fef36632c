Imports System.ComponentModel
Imports System.DirectoryServices
Imports Ellerix.Migration.Staging
Imports Ellerix.Migration.Staging.LDAP.Common

Partial Public Class FrmAdClean
    Inherits System.Windows.Forms.Form

#Region "Scan"
    Private Sub DoUpdateScanStatsLabel(ByVal Stats As ScanStats)
        ' The label's Tag holds the format: {0} ready, {1} pending, {2} with issues.
        lblscanStatus.Text = String.Format(CStr(lblscanStatus.Tag), Stats.Ready, Stats.Pending, Stats.HaveIssue)
    End Sub

    Private Sub CmdScanForIssues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdScanForIssues.Click
        ' The wizard cannot move while the scan runs; Cancel Scan and the progress bar show until it ends.
        CmdScanForIssues.Enabled = False
        cmdNext.Enabled = False
        CmdBack.Enabled = False
        cmdCancelScan.Enabled = True
        cmdCancelScan.Visible = True
        PbScan.Maximum = _SelectedItems.Count
        PbScan.Value = 0
        PbScan.Visible = True
        BGWScan.RunWorkerAsync()
    End Sub

    Private Sub cmdCancelScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelScan.Click
        ' The scan stops after the item it is checking.
        BGWScan.CancelAsync()
        cmdCancelScan.Enabled = False
    End Sub

    ''' <summary>
    ''' The codes ScanForIssues reports: 999 a message that ends the scan, 543 an item with an
    ''' issue, 22 an item that is ready, 6868 the counts, 7777 one item done.
    ''' </summary>
    Private Sub BGWScan_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles BGWScan.ProgressChanged
        Select Case e.ProgressPercentage
            Case 999
                MsgBox(CStr(e.UserState), MsgBoxStyle.Critical, "Scan failed")
            Case 543
                Dim Report As BGWReportError = CType(e.UserState, BGWReportError)
                Report.LV.ImageIndex = 2
                Report.LV.SubItems(1).Text = "Has Issues"
                Report.LV.SubItems(2).Text = Report.Reason
            Case 22
                Dim Item As ListViewItem = CType(e.UserState, ListViewItem)
                Item.ImageIndex = 1
                Item.SubItems(1).Text = "Ready"
                Item.SubItems(2).Text = ""
            Case 6868
                DoUpdateScanStatsLabel(CType(e.UserState, ScanStats))
            Case 7777
                If PbScan.Value < PbScan.Maximum Then PbScan.Value += 1
        End Select
    End Sub

    Private Sub BGWScan_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BGWScan.RunWorkerCompleted
        Scanning = False
        _ScanRunOnce = True
        PbScan.Visible = False
        cmdCancelScan.Visible = False
        CmdScanForIssues.Enabled = True
        cmdNext.Enabled = True
        CmdBack.Enabled = True
        DoUpdateScanStatsLabel(DoScanCounts())
    End Sub

    Private Sub cmdExportScanList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportScanList.Click
        If ListView2.Items.Count = 0 Then
            Beep()
            Exit Sub
        End If
        Dim _Stream As IO.StreamWriter = Nothing
        Try
            With SFD_Tab
                .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                .FileName = "Contacts scan results.TAB"
                If .ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Try
                _Stream = IO.File.CreateText(.FileName)
                _Stream.WriteLine("NAME" & vbTab & "STATUS" & vbTab & "NOTES")
                For Each _Item As ListViewItem In ListView2.Items
                    _Stream.WriteLine(_Item.Text & vbTab & _Item.SubItems(1).Text & vbTab & _Item.SubItems(2).Text)
                Next
            End With
        Catch ex As Exception
            MsgBox("Error exporting the scan list. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error during export")
        Finally
            If _Stream IsNot Nothing Then _Stream.Close()
        End Try
    End Sub
#End Region

#Region "Conversion"
    Private Sub ButBrowseForNewTargetContiner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButBrowseForNewTargetContiner.Click
        Using Browser As New FormBrowseAD
            Browser.AllowContainerSelection = True
            Browser.AllowedObjectTypes = AdBrowser.AllowedObjectTypes.OnlyOUs
            Browser.DialogTitle = "Select the container for the new mail-enabled users"
            Browser.AuthPackage = New ADBrowserAuthPackage(_TargetOrg.Creds.ServerName, _TargetOrg.Creds.LdapPort, AuthenticationTypes.Secure Or AuthenticationTypes.ServerBind, _TargetOrg.Creds.Username, _TargetOrg.Creds.Domain, _TargetOrg.Creds.Password)
            If Browser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then txttargetLDAPPAth.Text = Browser.SelectedObjectDN
        End Using
    End Sub

    ''' <summary>
    ''' Converts each ready contact: a new user is made in the chosen container, the contact is
    ''' rewritten so its alias and addresses are free (DoSourceMods), and the user is mail-enabled
    ''' with the contact's alias and external address, then given the options ticked. A failure
    ''' rolls the contact back and removes the new user. Every step goes to the log.
    ''' </summary>
    Private Sub BGWMigrate_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles BGWMigrate.DoWork
        Dim bgw As BackgroundWorker = CType(sender, BackgroundWorker)
        _IsMigrating = True
        _LogFile = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "Contact cleanup " & Now.ToString("yyyy-MM-dd HHmmss") & ".log")
        Dim Creds As NetCredential = _TargetOrg.Creds
        Dim LdapRoot As String = "LDAP://" & Creds.ServerName & ":" & Creds.LdapPort.ToString & "/"
        Dim Completed As Integer = 0, Failed As Integer = 0
        ReportStatus(bgw, "Converting " & _SelectedItems.Count & " contacts to mail-enabled users in " & txttargetLDAPPAth.Text)

        For Each Selection As KeyValuePair(Of Guid, ContactSelection) In _SelectedItems
            If bgw.CancellationPending Then
                ReportStatus(bgw, "The conversion was cancelled.")
                e.Cancel = True
                Exit For
            End If
            Dim ContactDN As String = CStr(Selection.Value.BrowseDataRow("Distinguished Name"))
            bgw.ReportProgress(1, ContactDN)
            Dim Contact As DirectoryEntry = Nothing
            Dim NewUser As DirectoryEntry = Nothing
            Dim RollBackProps As List(Of RollBackProp) = Nothing
            Try
                Contact = GetAdObject(LdapRoot & ContactDN, Creds.Domain, Creds.Username, Creds.Password, False, False, Nothing)
                Dim MailAlias As String = GetStringProp(Contact, "mailNickname", vbCr)
                Dim ExternalAddress As String = GetStringProp(Contact, "targetAddress", vbCr)
                Dim WasHidden As Boolean = GetBooleanProp(Contact, "msExchHideFromAddressLists")
                Dim Groups As Array = CType(GetProp(Contact, "memberOf", True), Array)

                Dim Container As DirectoryEntry = GetAdObject(LdapRoot & txttargetLDAPPAth.Text, Creds.Domain, Creds.Username, Creds.Password, False, False, Nothing)
                NewUser = Logic.DoBuildSynchTarget(_TargetOrg.EllerixDC, Container, GetStringProp(Contact, "cn", vbCr), CleanSamAccountName(MailAlias), iBase.ObjectType.MailEnabledUser, "", "", False, Nothing, Contact)
                Dim NewUserDN As String = GetStringProp(NewUser, "distinguishedName", vbCr)
                ReportStatus(bgw, "Created the user " & NewUserDN & " for the contact " & ContactDN)

                RollBackProps = DoSourceMods(Contact, NewUserDN)
                ReportStatus(bgw, "Rewrote the contact " & ContactDN & " as migrated to " & NewUserDN)

                Dim Errors As String = String.Empty
                _TargetOrg.ExchangePowerShell.EnableMailUser(NewUserDN, ExternalAddress, MailAlias, Errors)
                If Errors <> String.Empty Then Throw New Exception("Could not mail-enable the user " & NewUserDN & ". The error was: " & Errors)
                ReportStatus(bgw, "Mail-enabled the user " & NewUserDN & " with the alias " & MailAlias & " and the address " & ExternalAddress)

                If Not chkuseRUS.Checked Then
                    _TargetOrg.ExchangePowerShell.SetMailUser(NewUserDN, New Dictionary(Of String, Object) From {{"EmailAddressPolicyEnabled", "SwitchParameter(False)"}}, Errors)
                    If Errors <> String.Empty Then ReportStatus(bgw, "Could not turn off the e-mail address policy for " & NewUserDN & ". The error was: " & Errors)
                End If
                If chkMigProxys.Checked Then Logic.DoEmailAddresses(Contact, NewUser, False, Nothing, True)
                If chkpreservehidefromab.Checked AndAlso WasHidden Then SetProp(NewUser, "msExchHideFromAddressLists", True, True)
                If chkReAddAllGroups.Checked AndAlso Groups.Length <> 0 Then
                    Dim GroupResult As New groupStatus
                    For Each GroupDN As String In Groups
                        Try
                            Dim Group As DirectoryEntry = GetAdObject(LdapRoot & GroupDN, Creds.Domain, Creds.Username, Creds.Password, False, False, Nothing)
                            Group.Properties("member").Add(NewUserDN)
                            Group.CommitChanges()
                            GroupResult.ok += 1
                            GroupResult.AddedGroups &= GroupDN & "; "
                        Catch ex As Exception
                            GroupResult.Failed += 1
                            GroupResult.FailedGroups &= GroupDN & " (" & ex.Message & "); "
                        End Try
                    Next
                    ReportStatus(bgw, String.Format("Added {0} to {1} group(s): {2} Failed for {3} group(s): {4}", NewUserDN, GroupResult.ok, GroupResult.AddedGroups, GroupResult.Failed, GroupResult.FailedGroups))
                End If
                Completed += 1
                ReportStatus(bgw, "Converted the contact " & ContactDN)
            Catch ex As Exception
                Failed += 1
                ReportStatus(bgw, "Error converting the contact " & ContactDN & ". The error was: " & If(ex.InnerException, ex).Message)
                If RollBackProps IsNot Nothing Then
                    For Each RollBackError As Exception In DoRollBack(Contact, RollBackProps)
                        ReportStatus(bgw, RollBackError.Message & ": " & RollBackError.InnerException.Message)
                    Next
                    ReportStatus(bgw, "Rolled back the contact " & ContactDN)
                End If
                If NewUser IsNot Nothing Then
                    Try
                        NewUser.DeleteTree()
                    Catch ex2 As Exception
                        ReportStatus(bgw, "Could not remove the new user. The error was: " & ex2.Message)
                    End Try
                End If
            End Try
            bgw.ReportProgress(3, New Integer() {_SelectedItems.Count, Completed, Failed})
        Next
        ReportStatus(bgw, String.Format("Conversion finished: {0} converted, {1} failed.", Completed, Failed))
    End Sub

    ''' <summary>
    ''' The codes BGWMigrate_DoWork reports: 1 the contact now converted, 2 a status line
    ''' (ReportStatus), 3 the totals (all, converted, failed).
    ''' </summary>
    Private Sub BGWMigrate_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles BGWMigrate.ProgressChanged
        Select Case e.ProgressPercentage
            Case 1
                lblCurrentObjectName.Values.ExtraText = CStr(e.UserState)
            Case 2
                lblCurrentStatus.Text = CStr(e.UserState)
            Case 3
                Dim Totals() As Integer = CType(e.UserState, Integer())
                lblTotalContacts.Values.ExtraText = Totals(0).ToString
                lblTotalCompleted.Values.ExtraText = Totals(1).ToString
                lblTotalFailed.Values.ExtraText = Totals(2).ToString
                ProgressBar.Maximum = Totals(0)
                ProgressBar.Value = Totals(1) + Totals(2)
        End Select
    End Sub

    ''' <summary>
    ''' The log can be viewed once the conversion ends; Next becomes Close.
    ''' </summary>
    Private Sub BGWMigrate_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles BGWMigrate.RunWorkerCompleted
        _IsMigrating = False
        If e.Error IsNot Nothing Then
            lblCurrentStatus.Text = "The conversion stopped. The error was: " & e.Error.Message
            ReportStatus(BGWMigrate, lblCurrentStatus.Text, True)
        End If
        cmdCancel.Enabled = False
        CmdViewLog.Enabled = True
        cmdNext.Text = "&Close"
        cmdNext.Enabled = True
    End Sub
#End Region

End Class
