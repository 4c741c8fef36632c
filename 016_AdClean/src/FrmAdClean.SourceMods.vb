' Prepares a source directory object for conversion by changing its mail-related attributes, and
' records each original value so the changes can be undone. DoSourceMods edits the entry one step
' at a time and commits after each step. As it goes, it builds a list of RollBackProp records.
' When a later step fails, it hands that list to DoRollBack, which writes every recorded value
' back and collects per-property failures instead of stopping. ParseSMTPForMods and
' CleanSamAccountName are string helpers, ReportStatus writes to the shared _LogFile and to the
' BackgroundWorker, and the remaining handlers drive cancelling, log viewing and list sorting on
' the form.
Imports System.Runtime.InteropServices
Imports System.DirectoryServices


Imports System.IO
Imports System.ComponentModel

Imports System.Security.AccessControl

Imports System.Security.Principal

Imports WindowsEnvironmentPickers
Imports Infragistics.Win.UltraWinTree



Partial Public Class FrmAdClean
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Function DoRollBack(ByVal Sde As DirectoryEntry, ByVal _RollBackProps As List(Of RollBackProp)) As List(Of Exception)
        ' Failures are gathered here rather than thrown, so one bad property does not stop the
        ' rest from being restored; an empty list back means every record was written without
        ' error.
        Dim t As New List(Of Exception)

        ' A Nothing or empty list returns an empty exception list without touching the entry.
        If Not _RollBackProps Is Nothing AndAlso _RollBackProps.Count <> 0 Then


            ' Records are replayed in the order DoSourceMods added them, and each is committed on
            ' its own, so a failure affects only that property.
            For Each _RollbackProp As RollBackProp In _RollBackProps

                ' A Nothing value means the property had no value before the change, so it is
                ' cleared rather than assigned.
                If _RollbackProp.Value Is Nothing Then
                    'Reset to Null
                    Try
                        Sde.Properties(_RollbackProp.PropName).Clear()
                        Sde.CommitChanges()
                    Catch ex As Exception
                        ' RefreshCache reloads the entry from the directory, dropping the
                        ' uncommitted edit so the next record's CommitChanges does not resend it.
                        Sde.RefreshCache()
                        t.Add(New Exception("Could not roll back the source property " & _RollbackProp.PropName, ex))
                    End Try
                ElseIf _RollbackProp.Value.GetType.ToString = "System.DirectoryServices.PropertyValueCollection" Then
                    'multivalue
                    Try
                        ' A multi-valued original is restored by clearing and re-adding its whole
                        ' set, so the property ends with exactly the recorded values.
                        Sde.Properties(_RollbackProp.PropName).Clear()
                        Sde.Properties(_RollbackProp.PropName).AddRange(_RollbackProp.Value)
                        Sde.CommitChanges()
                    Catch ex As Exception
                        Sde.RefreshCache()
                        t.Add(New Exception("Could not roll back the source property " & _RollbackProp.PropName, ex))
                    End Try
                Else
                    'single value
                    Try
                        ' Strings and Booleans, such as the recorded mailNickname or the False
                        ' stored for msExchHideFromAddressLists, are assigned as one value.
                        Sde.Properties(_RollbackProp.PropName).Value = _RollbackProp.Value
                        Sde.CommitChanges()
                    Catch ex As Exception
                        Sde.RefreshCache()
                        t.Add(New Exception("Could not roll back the source property " & _RollbackProp.PropName, ex))
                    End Try
                End If
            Next

        End If
        Return t
    End Function


    ''' <summary>
    ''' Drops the "SMTP:" prefix and turns "@" into ".", so "SMTP:name@domain" becomes
    ''' "name.domain"; empty input returns an empty string.
    ''' </summary>
    Private Function ParseSMTPForMods(ByVal PrimarySMTP As String) As String
        If PrimarySMTP <> String.Empty AndAlso PrimarySMTP IsNot Nothing Then
            Dim t As String = String.Empty

            Return PrimarySMTP.Replace("SMTP:", String.Empty).Replace("@", ".")
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Returns the list of every value it replaced, which a caller can later pass to DoRollBack.
    ''' Returns Nothing only when Sde is Nothing, and throws once a step fails, after trying to
    ''' restore what was recorded.
    ''' </summary>
    Private Function DoSourceMods(ByVal Sde As DirectoryEntry, ByVal TargetObjectDN As String) As List(Of RollBackProp)

        If Sde Is Nothing Then
            Return Nothing
        End If

        Try
            ' This write happens before any rollback record exists and its failures are ignored,
            ' so DoRollBack never undoes it.
            Ellerix.Migration.Staging.LDAP.Common.SetProp(Sde, "msexchpoliciesexcluded", "{26491CFC-9E50-4857-861B-0CB8DF22B5D7}", True)
        Catch ex As Exception
            'Ignore
        End Try

        Dim TRet As New List(Of RollBackProp)

        Dim _Proxyaddresses As New List(Of String)
        Dim _Targetaddress As String = String.Empty

        'proxyAddresses

        'Proxy Addresses existing(rollback support)

        If Not Ellerix.Migration.Staging.LDAP.Common.GetStringProp(Sde, "proxyAddresses", vbCr) = "" Then
            ' Only entries that already have proxy addresses get new addresses; otherwise
            ' proxyAddresses, mail and targetAddress are left alone and not recorded.
            Dim RollBackPropProxyAddresses As New RollBackProp
            With RollBackPropProxyAddresses
                .PropName = "proxyAddresses"
                ' The original set is read before any edit, so the record holds the pre-change
                ' values.
                .Value = Ellerix.Migration.Staging.LDAP.Common.GetProp(Sde, "proxyAddresses", False)
            End With
            TRet.Add(RollBackPropProxyAddresses)


            'proxyAddress modified
            For Each proxyaddressvar As String In Ellerix.Migration.Staging.LDAP.Common.GetStringProp(Sde, "proxyAddresses", vbCr).Split(vbCr.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                ' The match is case sensitive, so only uppercase "SMTP:" entries are taken; if
                ' several match, the last one wins.
                If proxyaddressvar.StartsWith("SMTP:", StringComparison.InvariantCulture) Then _Targetaddress = proxyaddressvar
                ' Each existing address is kept but prefixed with "$", e.g. "smtp:x" becomes
                ' "$smtp:x", so no old entry still begins with its address type.
                _Proxyaddresses.Add("$" & proxyaddressvar)
            Next

            ' A marker entry stores the DN of the object this one was migrated to.
            _Proxyaddresses.Add("MIGRATED:" & TargetObjectDN)

            If _Targetaddress <> String.Empty Then
                _Targetaddress = ParseSMTPForMods(_Targetaddress) & "@HasBeenMigratedTo.NewMailEnabledUser"
            Else
                ' Without an "SMTP:" entry, the first 8 hex characters of a new GUID form the
                ' local part.
                _Targetaddress = System.Guid.NewGuid.ToString.Substring(0, 8) & "@HasBeenMigratedTo.NewMailEnabledUser"
            End If

            'targetaddress rollback info

            'targetAddress existing (rollback support)
            Dim RollBackPropTargetaddress As New RollBackProp
            With RollBackPropTargetaddress
                .PropName = "targetAddress"
                .Value = Ellerix.Migration.Staging.LDAP.Common.GetProp(Sde, "targetAddress", False)
            End With
            TRet.Add(RollBackPropTargetaddress)

            'mail existing (rollback support)
            Dim RollBackPropMail As New RollBackProp
            With RollBackPropMail
                .PropName = "mail"
                .Value = Ellerix.Migration.Staging.LDAP.Common.GetProp(Sde, "mail", False)
            End With
            TRet.Add(RollBackPropMail)

            ' The new address is added last as the only "SMTP:" entry, and the same value goes
            ' into mail and targetAddress below so all three agree.
            _Proxyaddresses.Add("SMTP:" & _Targetaddress)

            Sde.Properties("proxyAddresses").Value = _Proxyaddresses.ToArray

            Sde.Properties("mail").Value = _Targetaddress

            Sde.Properties("targetAddress").Value = _Targetaddress

            Try
                ' A commit failure here is wrapped and thrown straight to the caller.
                Sde.CommitChanges()
            Catch ex As Exception
                Throw New Exception("Could not modify source contacts email address for conversion", ex)
            End Try

        End If



        'mailNickname

        'make/modify MailNickname to avoid ldap conflict
        If Not Ellerix.Migration.Staging.LDAP.Common.GetStringProp(Sde, "mailNickname", vbCr) = "" Then

            'mailNickname existing (rollback support)

            Dim RollBackPropMailnickname As New RollBackProp
            ' Stored as a single string, so DoRollBack restores it through its single-value
            ' branch.
            With RollBackPropMailnickname
                .PropName = "mailNickname"
                .Value = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(Sde, "mailNickname", vbCr)
            End With
            TRet.Add(RollBackPropMailnickname)

            Try
                ' For example a nickname "alias" becomes "MIG$alias".
                Sde.Properties("mailNickname").Value = "MIG$" & Ellerix.Migration.Staging.LDAP.Common.GetStringProp(Sde, "mailNickname", vbCr)
                Sde.CommitChanges()
            Catch ex As Exception
                ' RefreshCache drops the failed edit before DoRollBack replays all records
                ' gathered so far, including the proxy address changes already committed.
                Sde.RefreshCache()
                DoRollBack(Sde, TRet)
                Throw New Exception("Could not modify source contacts MailNickName for conversion", ex)
            End Try

        End If

        'legacyExchangeDN
        If Not Ellerix.Migration.Staging.LDAP.Common.GetStringProp(Sde, "legacyExchangeDN", vbCr) = "" Then

            'ledacyExchangeDN existing (rollback support)
            Dim RollBackPropLegacyExchangeDN As New RollBackProp
            With RollBackPropLegacyExchangeDN
                .PropName = "legacyExchangeDN"
                .Value = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(Sde, "legacyExchangeDN", vbCr)
            End With
            TRet.Add(RollBackPropLegacyExchangeDN)

            Try
                ' &= appends to the cached value, so the DN keeps its text and ends in
                ' "$MIGRATED".
                Sde.Properties("legacyExchangeDN").Value &= "$MIGRATED"
                Sde.CommitChanges()
            Catch ex As Exception
                Sde.RefreshCache()
                DoRollBack(Sde, TRet)
                Throw New Exception("Could not modify source contacts legacyExchangeDN for conversion", ex)
            End Try

        End If

        ' Both branches add a record, so the hide flag is always in the rollback list; when it was
        ' unset, False is recorded instead of Nothing, so a rollback writes False rather than
        ' clearing it.
        If Not Ellerix.Migration.Staging.LDAP.Common.GetProp(Sde, "msExchHideFromAddressLists", False) Is Nothing Then

            'mebeefied already(rollback support)
            Dim RollBackPropHideFromAddressLists As New RollBackProp
            With RollBackPropHideFromAddressLists
                .PropName = "msExchHideFromAddressLists"
                .Value = Ellerix.Migration.Staging.LDAP.Common.GetProp(Sde, "msExchHideFromAddressLists", False)
            End With
            TRet.Add(RollBackPropHideFromAddressLists)

        Else
            'not mebeefied already (rollback support)
            Dim RollBackPropHideFromAddressLists As New RollBackProp
            With RollBackPropHideFromAddressLists
                .PropName = "msExchHideFromAddressLists"
                .Value = False
            End With
            TRet.Add(RollBackPropHideFromAddressLists)
        End If


        'msExchHideFromAddressLists
        Try
            ' Because its record was added above, a failure here rolls this property back together
            ' with every earlier change.
            Ellerix.Migration.Staging.LDAP.Common.SetProp(Sde, "msExchHideFromAddressLists", True, True)
        Catch ex As Exception
            Sde.RefreshCache()
            DoRollBack(Sde, TRet)
            Throw New Exception("Could not modify source contacts msExchHideFromAddressLists for conversion", ex)
        End Try

        'Info

        Try

            Dim InfoMigrated As String
            ' CType on Date.Now uses the current culture's date format, so the stamp's layout
            ' depends on machine settings.
            InfoMigrated = "Migrated to new MailEnabledUser on " & CType(Date.Now, String)
            If Not Ellerix.Migration.Staging.LDAP.Common.GetStringProp(Sde, "info", vbCr) = "" Then


                'existing(rollback support)
                Dim RollBackPropInfo As New RollBackProp
                With RollBackPropInfo
                    .PropName = "info"
                    .Value = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(Sde, "info", vbCr)
                End With
                TRet.Add(RollBackPropInfo)

                ' The stamp is placed directly in front of the old text with no separator.
                Sde.Properties("info").Value = InfoMigrated & Ellerix.Migration.Staging.LDAP.Common.GetStringProp(Sde, "info", vbCr)

            Else
                'no value currently exists so rollback support will be spotty

                Dim RollBackPropInfo As New RollBackProp
                With RollBackPropInfo
                    .PropName = "info"
                    ' Nothing makes DoRollBack clear info, returning it to empty.
                    .Value = Nothing
                End With
                TRet.Add(RollBackPropInfo)

                Sde.Properties("info").Value = InfoMigrated

            End If
            ' One commit covers both branches; any failure inside this Try, including reading
            ' info, leads to refresh and rollback.
            Sde.CommitChanges()
        Catch ex As Exception
            Sde.RefreshCache()
            DoRollBack(Sde, TRet)
            Throw New Exception("Could not modify source contacts info for conversion", ex)
        End Try

        ' TRet lists the records in the order the changes were made.
        Return TRet

    End Function


    ''' <summary>
    ''' In sAMAccountName mode (the default), input over 20 characters returns Nothing with a
    ''' message in onError; alias mode has no length limit and also replaces ".".
    ''' </summary>
    Private Function CleanSamAccountName(ByVal inputStr As String, Optional ByRef onError As String = Nothing, Optional ByVal IsAliasNotSamAccountName As Boolean = False) As String


        'badchars are '*=+[]\|;:"<>,./?
        Try
            ' Length is checked before replacement; replacing characters never changes the length.
            ' A Nothing input throws inside this Try, is caught, and Nothing comes back with onError
            ' unchanged.
            If Not IsAliasNotSamAccountName AndAlso inputStr.Length > 20 Then
                onError = "SamAccountName is larger than 20 characters"
                Return Nothing
            End If

            ' Each listed character becomes "_" one for one; e.g. "a.b:c" gives "a.b_c" as a
            ' sAMAccountName and "a_b_c" as an alias.
            Dim replacement As String = "_"
            inputStr = inputStr.Replace("*", replacement)
            inputStr = inputStr.Replace("=", replacement)
            inputStr = inputStr.Replace("+", replacement)
            inputStr = inputStr.Replace("[", replacement)
            inputStr = inputStr.Replace("]", replacement)
            inputStr = inputStr.Replace("\", replacement)
            inputStr = inputStr.Replace("|", replacement)
            inputStr = inputStr.Replace(";", replacement)
            inputStr = inputStr.Replace(":", replacement)
            inputStr = inputStr.Replace("""", replacement)
            inputStr = inputStr.Replace(",", replacement)
            inputStr = inputStr.Replace("<", replacement)
            inputStr = inputStr.Replace(">", replacement)
            If IsAliasNotSamAccountName = True Then
                inputStr = inputStr.Replace(".", replacement)
            End If
            inputStr = inputStr.Replace("/", replacement)
            inputStr = inputStr.Replace("?", replacement)
        Catch ex As Exception
            'Will return original anyway
        End Try

        Return inputStr


    End Function

    ''' <summary>
    ''' Each status line is appended to _LogFile with a timestamp. Unless DontSendToUI is True, it
    ''' is then passed to ReportProgress as the user state with a fixed percentage of 2.
    ''' </summary>
    Private Sub ReportStatus(ByVal bgw As System.ComponentModel.BackgroundWorker, ByVal Status As String, Optional ByVal DontSendToUI As Boolean = False)
        Try
            ' AppendAllText opens and closes the file on each call, creating it if absent.
            File.AppendAllText(_LogFile, System.DateTime.Now.ToString & " - " & Status & vbCrLf)
        Catch ex As Exception
            'carry on. logger is best effort
        End Try


        If DontSendToUI = False Then
            bgw.ReportProgress(2, Status)
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As System.EventArgs) Handles cmdCancel.Click


        ' CancelAsync only sets CancellationPending, which the worker must check to stop itself;
        ' disabling the button keeps the request from being sent again.
        If MsgBox("Are you sure you want to cancel the conversion process? Once canceled, the process cannot be restart again.", MsgBoxStyle.YesNo, "Confirm Cancel") = MsgBoxResult.Yes Then
            BGWMigrate.CancelAsync()
            cmdCancel.Enabled = False
        End If
    End Sub


    Private Sub CmdViewLog_Click(sender As System.Object, e As System.EventArgs) Handles CmdViewLog.Click

        Try
            ' Process.Start with a file path opens it in the program associated with its
            ' extension; any failure shows a message naming the log path.
            System.Diagnostics.Process.Start(_LogFile)
        Catch ex As Exception
            MsgBox("Error displaying log file " & _LogFile, MsgBoxStyle.Critical, "Error")
        End Try

    End Sub

    Private Sub ListView2_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView2.ColumnClick

        ' A click on a new column sorts it ascending; clicking the same column again flips between
        ' ascending and descending.
        If e.Column <> sortColumnLV2 Then
            ' Set the sort column to the new column.
            sortColumnLV2 = e.Column
            ' Set the sort order to ascending by default.
            Me.ListView2.Sorting = Windows.Forms.SortOrder.Ascending
        Else
            ' Determine whether the sort order is ascending or descending.
            If (Me.ListView2.Sorting = Windows.Forms.SortOrder.Ascending) Then
                Me.ListView2.Sorting = Windows.Forms.SortOrder.Descending
            Else
                Me.ListView2.Sorting = Windows.Forms.SortOrder.Ascending
            End If
        End If

        ' Call the sort method to manually sort.
        Me.ListView2.Sort()
        ' Set the ListViewItemSorter property to a new ListViewItemComparer
        ' object. Setting this property immediately sorts the 
        ' ListView using the ListViewItemComparer object.
        Me.ListView2.ListViewItemSorter = New ListViewItemComparer(e.Column, Me.ListView2.Sorting)
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Base Dispose runs in Finally, so the form is still released if disposing components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
