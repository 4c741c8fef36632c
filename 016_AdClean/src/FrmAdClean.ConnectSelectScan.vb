' Lets the user enter the target connection details, browse for directory contacts, keep them in a
' selection list, export that list to a tab-separated file, and scan each selected contact on a
' background worker before conversion. The dictionary _SelectedItems, keyed by each contact's
' object GUID, ties the parts together. The browse handler adds to it and the remove button
' deletes from it. The two list-view refresh methods rebuild their views from it, and
' ScanForIssues writes each entry's Status and LastScanNotes. RefreshScanListview stores each
' entry's ScanListViewItem, and the scan passes that item back in its progress reports.
' DoScanCounts tallies statuses for the stats label and for progress reports.
Imports System.Runtime.InteropServices
Imports Ellerix.Components
Imports Infragistics.Win
Imports Ellerix.Migration.Staging
Imports Ellerix.Migration.Staging.LDAP
Imports Ellerix.Migration.Staging.LDAP.Common
Imports System.DirectoryServices
Partial Public Class FrmAdClean
    Inherits System.Windows.Forms.Form

#Region "Methods"

#Region "Connectivity"

    Private Sub btnSelectTargetCreds_Click(sender As Object, e As EventArgs) Handles btnSelectTargetCreds.Click
        Using sds As New frmCredentials
            ' The boxes change only when the dialog returns OK, so a cancel keeps whatever was
            ' entered before.
            If sds.ShowDialog(Me) = DialogResult.OK Then
                txtTarget_DC.Text = sds.SelectedServer
                txtTarget_UserName.Text = sds.SelectedUsername
                ' The backslash form is tested first. Index 1 keeps only the text up to any second
                ' backslash, so "A\b\c" yields user "b".
                If txtTarget_UserName.Text.Contains("\") Then
                    txtTarget_Domain.Text = txtTarget_UserName.Text.Split("\")(0)
                    txtTarget_UserName.Text = txtTarget_UserName.Text.Split("\")(1)
                ElseIf txtTarget_UserName.Text.Contains("@") Then
                    ' Only the text between the first and second at sign becomes the domain. For
                    ' "a@b@c" the domain is "b" and the user is "a".
                    txtTarget_Domain.Text = txtTarget_UserName.Text.Split("@")(1)
                    txtTarget_UserName.Text = txtTarget_UserName.Text.Split("@")(0)
                End If

                txtTarget_password.Text = sds.SelectedPassword

            End If
        End Using
    End Sub


    Private Function DoGetExchange2010PowerShell(ByVal Creds As NetCredential, ByVal Exinfo As EXOrgInfo) As Object
        ' A non-empty PowerShellHostOverride setting takes precedence. Its host name is used
        ' alone, and the server list in Exinfo is never consulted.
        If Ellerix.Migration.Staging.Common.ObtainAppSetting("PowerShellHostOverride", Ellerix.Migration.Staging.Common.AppSettingType.STRINGTYPE, "Control", False, "") <> String.Empty Then
            Try
                ' LoadFrom throws if the DLL is absent from the application folder. That exception
                ' reaches the caller through the rethrow below.
                Dim _TypesInThisAssembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(My.Application.Info.DirectoryPath & "\Ellerix.Staging.Ex2010PowerShell.dll")
                'First attempt to load an overridden server name.
                Dim _Administration As Object = _TypesInThisAssembly.CreateInstance("Ellerix.Migration.Staging.Exchange2010.Exchange2010Administration", True, Reflection.BindingFlags.Public Or Reflection.BindingFlags.CreateInstance Or Reflection.BindingFlags.Instance, Nothing, New Object() {String.Format("http://{0}/PowerShell/?serializationLevel=Full", Ellerix.Migration.Staging.Common.ObtainAppSetting("PowerShellHostOverride", Ellerix.Migration.Staging.Common.AppSettingType.STRINGTYPE, "Control", False, "")), Creds}, Nothing, Nothing)
                ' CreateInstance returns Nothing when the type name is not found in the assembly.
                ' For the override host this becomes a NotSupportedException naming that host.
                If _Administration Is Nothing Then
                    Throw New NotSupportedException("The 'PowerShellHostOverride' host name " & Ellerix.Migration.Staging.Common.ObtainAppSetting("PowerShellHostOverride", Ellerix.Migration.Staging.Common.AppSettingType.STRINGTYPE, "Control", False, "") & " is not a valid Exchange PowersShell host.")
                Else
                    Return _Administration
                End If
            Catch EX As Exception
                Throw EX
            End Try
        End If
        ' When the server list is Nothing or empty, control falls straight through and the
        ' function returns Nothing.
        If Exinfo.ExchangeServers IsNot Nothing AndAlso Exinfo.ExchangeServers.Count <> 0 Then
            For Each _ExSrv As EXServerInfo In Exinfo.ExchangeServers
                Try
                    ' Servers flagged as none of the 2010, 2013, 2016 or 2019 versions are passed
                    ' over without any attempt.
                    If _ExSrv.ServerIs2010 OrElse _ExSrv.ServerIs2013 OrElse _ExSrv.ServerIs2016 OrElse _ExSrv.ServerIs2019 Then
                        Dim _TypesInThisAssembly As Reflection.Assembly = Reflection.Assembly.LoadFrom(My.Application.Info.DirectoryPath & "\Ellerix.Staging.Ex2010PowerShell.dll")
                        Dim _Administration As Object = _TypesInThisAssembly.CreateInstance("Ellerix.Migration.Staging.Exchange2010.Exchange2010Administration", True, Reflection.BindingFlags.Public Or Reflection.BindingFlags.CreateInstance Or Reflection.BindingFlags.Instance, Nothing, New Object() {String.Format("http://{0}/PowerShell/?serializationLevel=Full", _ExSrv.ServerName), Creds}, Nothing, Nothing)
                        ' A Nothing result moves on to the next qualifying server. Any exception
                        ' is rethrown at once, which ends the search.
                        If _Administration IsNot Nothing Then Return _Administration
                    End If
                Catch EX As Exception
                    Throw EX
                End Try
            Next
        End If
        ' Reached when there is no override, no qualifying server, or every attempt produced
        ' Nothing.
        Return Nothing
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles CmdBrowse.Click
        Dim ofr As New Ellerix.Classes.ADObjectBrowser.frmAccountPicker(False)
        ' Keeps the picker bound to the server typed in the form.
        ofr._PublicItems.ChangeServerButton = False
        ofr._PublicItems.SetRoot(String.Concat(Me.txtTarget_DC.Text, ":", TxtTaget_LDAP.Value.ToString), String.Concat(Me.txtTarget_Domain.Text, "\", Me.txtTarget_UserName.Text), Me.txtTarget_password.Text, "", False)
        ofr._PublicItems.EnabledObjectTypes = Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.Contacts
        ofr._PublicItems.AvailableObjectTypes = Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.Users Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.MailUsers Or Ellerix.Classes.ADObjectBrowser.frmObjectTypes.DefaultType.Contacts
        ofr.ShowDialog(Me)
        ' The picker's selection is read after the modal dialog closes, and nothing is done when
        ' zero items were picked.
        If Not ofr._PublicItems.SelectedCount = 0 Then
            Dim tmpcur As Cursor = Cursor.Current
            Try
                Me.Cursor = Cursors.WaitCursor
                Me.Refresh()
                For Each SelectedDataRow As Infragistics.Win.UltraWinDataSource.UltraDataRow In ofr._PublicItems.SelectedRows("targetAddress").Rows
                    If Not SelectedDataRow("Object ID") Is Nothing Then
                        ' The Guid constructor needs exactly 16 bytes. Any other length throws,
                        ' which the Catch reports; rows added before the bad one are kept.
                        Dim ContactGuid As New System.Guid(CType(SelectedDataRow("Object ID"), Byte()))
                        ' A contact already in the dictionary is not replaced, so picking it again
                        ' keeps its existing ContactSelection and scan status.
                        If Not _SelectedItems.ContainsKey(ContactGuid) Then _SelectedItems.Add(ContactGuid, New ContactSelection(SelectedDataRow))
                    End If
                Next
            Catch ex As Exception
                MsgBox("Error adding the selected contacts. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error adding contacts")
            Finally
                ' Runs even after an error, so any rows added before the failure appear in the
                ' list. It also restores the cursor saved before the work.
                RefrestSelectionListView()
                Me.Cursor = tmpcur
            End Try
        End If
    End Sub

#End Region
#Region "Scans"
    ''' <summary>
    ''' Rebuilds the scan list view with one row per selected contact: name, status text, and notes.
    ''' Notes appear only for HasIssues. Image index 0 marks Pending, 1 marks Ready and 2 marks
    ''' HasIssues, and any other status gets no subitems. Rows are collected first and added in a
    ''' single AddRange call.
    ''' </summary>
    Private Sub RefreshScanListview()
        ListView2.Items.Clear()
        ListView2.SelectedItems.Clear()

        Dim _Array As New List(Of ListViewItem)


        For Each Selection As KeyValuePair(Of Guid, ContactSelection) In _SelectedItems
            Dim ThisItem As New ListViewItem(CStr(Selection.Value.BrowseDataRow("Object Name")))
            Select Case Selection.Value.Status
                Case ObjectStatus.HasIssues
                    ThisItem.ImageIndex = 2
                    ThisItem.SubItems.Add("Has Issues")
                    ThisItem.SubItems.Add(Selection.Value.LastScanNotes)
                Case ObjectStatus.Pending
                    ThisItem.ImageIndex = 0
                    ThisItem.SubItems.Add("Pending")
                    ThisItem.SubItems.Add("")
                Case ObjectStatus.Ready
                    ThisItem.ImageIndex = 1
                    ThisItem.SubItems.Add("Ready")
                    ThisItem.SubItems.Add("")
            End Select
            ' ScanForIssues reports progress against this item. After a rebuild, only the newly
            ' created items are linked to the selections.
            Selection.Value.ScanListViewItem = ThisItem
            ' The GUID key in Tag lets a row be matched back to its dictionary entry.
            ThisItem.Tag = Selection.Key
            _Array.Add(ThisItem)
        Next
        ListView2.Items.AddRange(_Array.ToArray())
        _Array.Clear()
        ' Updates the stats label from the same statuses just displayed.
        DoUpdateScanStatsLabel(DoScanCounts())

    End Sub

    ''' <summary>
    ''' Rebuilds the selection list view. Its columns are name, namespace (the part of targetaddress
    ''' after the at sign), full target address, and distinguished name. The remove button is
    ''' disabled here because the rebuild clears the selection.
    ''' </summary>
    Private Sub RefrestSelectionListView()
        ListView1.Items.Clear()
        ListView1.SelectedItems.Clear()
        cmdRemoveSelected.Enabled = False

        Dim _Array As New List(Of ListViewItem)

        If _SelectedItems.Count <> 0 Then
            For Each Selection As KeyValuePair(Of Guid, ContactSelection) In _SelectedItems
                Dim ThisItem As New ListViewItem(CStr(Selection.Value.BrowseDataRow("Object Name")), 0)
                ' A DBNull address shows "<None>" in both address columns. An address without an
                ' at sign shows "N/A" as its namespace.
                If IsDBNull(Selection.Value.BrowseDataRow("targetaddress")) Then
                    ThisItem.SubItems.Add("<None>")
                    ThisItem.SubItems.Add("<None>")
                Else
                    Dim ThisAddress As String = CStr(Selection.Value.BrowseDataRow("targetaddress"))
                    If ThisAddress.Contains("@") Then
                        ThisItem.SubItems.Add(ThisAddress.Split("@")(1))
                    Else
                        ThisItem.SubItems.Add("N/A")
                    End If
                    ThisItem.SubItems.Add(ThisAddress)
                End If
                ' This fourth column (subitem 3) is what the export writes as DISTINGUISHEDNAME.
                ThisItem.SubItems.Add(Selection.Value.BrowseDataRow("Distinguished Name"))
                ThisItem.Tag = Selection.Key
                _Array.Add(ThisItem)
            Next
            ListView1.Items.AddRange(_Array.ToArray())
            _Array.Clear()
        End If
        ' The label's Tag holds a format string whose {0} receives the number of rows now listed.
        lblObjectsSelected.Text = String.Format(CStr(lblObjectsSelected.Tag), ListView1.Items.Count)
    End Sub

    ''' <summary>
    ''' Clicking a new column sorts ascending, and clicking the same column again toggles the
    ''' direction. Assigning ListViewItemSorter makes the ListView re-sort with the new comparer, so
    ''' the final order follows the clicked column and direction.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' If this is a new column, use ascending order.
        If Not (e.Column = Me.sortColumn) Then
            ' Sort on the new column.
            Me.sortColumn = e.Column
            Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
        Else
            ' Same column. Switch the sort order.
            If (Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending) Then
                Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Descending
            Else
                Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
            End If
        End If
        ' Sort.
        Me.ListView1.Sort()
        ' Set the ListViewItemSorter property to a new ListViewItemComparer
        ' object.
        Me.ListView1.ListViewItemSorter = New ListViewItemComparer(e.Column, Me.ListView1.Sorting)
    End Sub

    Private Sub ListView1_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        ' The remove button is usable only while at least one row is selected.
        cmdRemoveSelected.Enabled = ListView1.SelectedItems.Count <> 0
    End Sub
    ''' <summary>
    ''' Deletes the dictionary entries whose GUIDs sit in the selected rows' Tags, then rebuilds the
    ''' selection view. The scan view is not rebuilt here, so it changes only when
    ''' RefreshScanListview next runs.
    ''' </summary>
    Private Sub cmdRemoveSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveSelected.Click
        If ListView1.SelectedItems.Count <> 0 Then
            For Each SelectedRow As ListViewItem In ListView1.SelectedItems
                If _SelectedItems.ContainsKey(SelectedRow.Tag) Then _SelectedItems.Remove(SelectedRow.Tag)
            Next
            RefrestSelectionListView()

        End If
    End Sub

    Private Sub UltraTab1_ActiveTabChanging(sender As Object, e As Infragistics.Win.UltraWinTabControl.ActiveTabChangingEventArgs) Handles UltraTab1.ActiveTabChanging
        ' While AllowTabChange is False, every attempt to switch tabs is cancelled.
        If Not AllowTabChange Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Writes the selection view to a tab-separated file. The header is NAME, TARGETNAMESPACE,
    ''' TARGETADDRESS, DISTINGUISHEDNAME, followed by one line per row in the current display order.
    ''' An empty list only beeps.
    ''' </summary>
    Private Sub cmdExportSelectionList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExportSelectionList.Click
        If ListView1.Items.Count = 0 Then
            Beep()
            Exit Sub
        End If
        Dim _Stream As IO.StreamWriter = Nothing
        Try
            With SFD_Tab
                .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                .FileName = "Contacts selected for conversion.TAB"
                ' Cancelling the save dialog leaves the Try block, and the Finally block still
                ' resets the cursor.
                If .ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Try
                ' Any existing file at the chosen path is removed before a new one is created.
                If IO.File.Exists(.FileName) Then IO.File.Delete(.FileName)
                _Stream = IO.File.CreateText(.FileName)
                _Stream.WriteLine("NAME" & vbTab & "TARGETNAMESPACE" & vbTab & "TARGETADDRESS" & vbTab & "DISTINGUISHEDNAME")
                Me.Cursor = Cursors.WaitCursor : Me.Refresh()
                For Each _Item As ListViewItem In ListView1.Items
                    ' Subitems 1 to 3 are always present, because RefrestSelectionListView adds
                    ' three subitems to every row.
                    _Stream.WriteLine(_Item.Text & vbTab & _Item.SubItems(1).Text & vbTab & _Item.SubItems(2).Text & vbTab & _Item.SubItems(3).Text)
                Next
            End With
        Catch ex As Exception
            MsgBox("Error exporting list of contacts. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error during export")
        Finally
            ' Runs after success or failure. Lines written before an error are flushed and kept in
            ' the file.
            If _Stream IsNot Nothing Then
                _Stream.Flush() : _Stream.Close() : _Stream.Dispose() : _Stream = Nothing
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Runs on the worker thread. It sets Scanning and passes the worker itself into the scan so
    ''' the scan can report progress and check for cancellation. Nothing here sets Scanning back.
    ''' </summary>
    Private Sub BGWScan_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGWScan.DoWork
        Scanning = True
        Call ScanForIssues(sender)
    End Sub

    ''' <summary>
    ''' First binds to a global catalog in the target domain. Then each Pending or HasIssues contact
    ''' is reloaded and checked in this order: loadable, has mailNickname, alias does not start with
    ''' "MIG$", alias at most 20 characters, no duplicate alias, no alias matching a sAMAccountName,
    ''' no duplicate proxy or legacyExchangeDN, and not an alternate recipient. The first failure
    ''' sets HasIssues, stores the message and reports code 543, then skips the rest of that
    ''' contact's checks. A contact that passes everything becomes Ready.
    ''' </summary>
    Private Sub ScanForIssues(ByVal BGW As System.ComponentModel.BackgroundWorker)
        Try
            Dim targetGcSrv As String = String.Empty
            ' targetGc is a field shared with the duplicate checks below. If none is found, or
            ' binding throws, code 999 is reported with a message and no contact is checked.
            targetGc = GetFirstGCInDomain(_TargetOrg.Creds.ServerName, _TargetOrg.Creds.NetworkCreds, True, _TargetOrg.Creds.LdapPort, AuthenticationTypes.ServerBind Or AuthenticationTypes.Secure, targetGcSrv)
            If targetGc Is Nothing Then
                BGW.ReportProgress(999, "No GC in the target could be located.")
                Exit Sub
            End If
        Catch ex As Exception
            BGW.ReportProgress(999, "Error binding to GC in the target domain. Error: " & ex.ToString)
            Exit Sub
        End Try
        Try
            For Each Selection As KeyValuePair(Of Guid, ContactSelection) In _SelectedItems
                Dim SrcContactObject As DirectoryEntry = Nothing
                'NOT READY/SELECTED FOR MIGRATION
                If Selection.Value.Status = ObjectStatus.HasIssues Or Selection.Value.Status = ObjectStatus.Pending Then
                    'RELOAD THE SOURCE USER OBJECT
                    Dim Exc As Exception = Nothing
                    SrcContactObject = GetAdObject("LDAP://" & _TargetOrg.Creds.ServerName & ":" & _TargetOrg.Creds.LdapPort.ToString & "/" & Selection.Value.BrowseDataRow("Distinguished Name"), _TargetOrg.Creds.Domain, _TargetOrg.Creds.Username, _TargetOrg.Creds.Password, False, False, Exc)
                    If SrcContactObject Is Nothing Then
                        Dim tmpMessage As String = "The contact object " & CStr(Selection.Value.BrowseDataRow("Distinguished Name")) & " could not be loaded."
                        If Exc IsNot Nothing Then tmpMessage &= " Error:" & Exc.ToString
                        BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, tmpMessage))
                        Selection.Value.Status = ObjectStatus.HasIssues
                        Selection.Value.LastScanNotes = tmpMessage
                        GoTo NextItem
                    End If
                    Dim DupeIssue As String = String.Empty
                    If SrcContactObject.Properties.Contains("mailNickname") Then
                        ' An alias starting with "MIG$" is taken to mean the contact has already
                        ' been migrated.
                        If GetStringProp(SrcContactObject, "mailNickname", vbCr).StartsWith("MIG$") Then
                            Dim tmpMessage2 As String = "The contact object " & GetStringProp(SrcContactObject, "distinguishedName", vbCr) & " has already been migrated and cannot be migrated again."
                            BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, tmpMessage2))
                            Selection.Value.Status = ObjectStatus.HasIssues
                            Selection.Value.LastScanNotes = tmpMessage2
                            GoTo NextItem
                        End If
                    Else
                        Dim tmpMessage As String = "The contact object " & GetStringProp(SrcContactObject, "distinguishedName", vbCr) & " does not have a MailNickName (Alias)."
                        BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, tmpMessage))
                        Selection.Value.Status = ObjectStatus.HasIssues
                        Selection.Value.LastScanNotes = tmpMessage
                        GoTo NextItem
                    End If

                    If SrcContactObject.Properties.Contains("mailNickname") Then
                        ' An alias of exactly 20 characters passes this check, while one of 21
                        ' fails it.
                        If GetStringProp(SrcContactObject, "mailNickname", vbCr).Length > 20 Then
                            Dim tmpMessage As String = "The contact object " & GetStringProp(SrcContactObject, "distinguishedName", vbCr) & " has a MailNickName (Alias) that exceeds 20 characters in length."
                            BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, tmpMessage))
                            Selection.Value.Status = ObjectStatus.HasIssues
                            Selection.Value.LastScanNotes = tmpMessage
                            GoTo NextItem
                        End If
                    Else
                        Dim tmpMessage As String = "The contact object " & GetStringProp(SrcContactObject, "distinguishedName", vbCr) & " does not have a MailNickName (Alias)."
                        BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, tmpMessage))
                        Selection.Value.Status = ObjectStatus.HasIssues
                        Selection.Value.LastScanNotes = tmpMessage
                        GoTo NextItem
                    End If

                    Try
                        ' Passes the object's GUID string. When the check returns True, DupeIssue
                        ' holds the description of the duplicate object for the message. An
                        ' exception here is recorded as an issue, just like a found duplicate.
                        If Logic.DoCheckForDupeMailNickname(SrcContactObject, SrcContactObject.Guid.ToString, targetGc, DupeIssue, True) Then
                            Dim TmpMessage As String = "Duplicate object found matching MailNickName (Alias) for " & GetStringProp(SrcContactObject, "distinguishedName", vbCr) & ". Duplicate object: " & DupeIssue
                            BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, TmpMessage))
                            Selection.Value.Status = ObjectStatus.HasIssues
                            Selection.Value.LastScanNotes = TmpMessage
                            GoTo NextItem
                        End If
                    Catch ex As Exception
                        Dim TmpMessage As String = "Error searching target for duplicate MailNickName (Alias) for source user " & GetStringProp(SrcContactObject, "distinguishedName", vbCr) & ". Error:" & ex.ToString
                        BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, TmpMessage))
                        Selection.Value.Status = ObjectStatus.HasIssues
                        Selection.Value.LastScanNotes = TmpMessage
                        GoTo NextItem
                    End Try
                    'ALSO CHECK FOR SAMACCOUNTNAME
                    If DupeIssue = String.Empty Then
                        If SrcContactObject.Properties.Contains("mailNickname") Then
                            Try
                                If Logic.DoCheckForDupeSamAccountName(SrcContactObject, targetGc, Nothing, DupeIssue, True) Then
                                    Dim TmpMessage As String = "Duplicate object found matching MailNickName (Alias) to sAMAccountName for " & GetStringProp(SrcContactObject, "distinguishedName", vbCr) & ". Duplicate object: " & DupeIssue
                                    BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, TmpMessage))
                                    Selection.Value.Status = ObjectStatus.HasIssues
                                    Selection.Value.LastScanNotes = TmpMessage
                                    GoTo NextItem
                                End If
                            Catch ex As Exception
                                Dim TmpMessage As String = "Error searching target for duplicate SamAccountName for source user " & GetStringProp(SrcContactObject, "distinguishedName", vbCr) & ". Error:" & ex.ToString
                                BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, TmpMessage))
                                Selection.Value.Status = ObjectStatus.HasIssues
                                Selection.Value.LastScanNotes = TmpMessage
                                GoTo NextItem
                            End Try
                        End If
                    End If
                    'ALSO CHECK FOR DUPLICATE PROXY/X500. SCAN ALL PROXY VALUES, INCLUDING LEGACY
                    If DupeIssue = String.Empty Then
                        Try
                            Dim _legExchDN As String = GetStringProp(SrcContactObject, "legacyExchangeDN", vbCr)
                            ' Prefixing "x500:" puts legacyExchangeDN in proxy-address form, for
                            ' example "/o=Org/cn=Bob" becomes "x500:/o=Org/cn=Bob". An empty value
                            ' stays empty.
                            If _legExchDN <> String.Empty Then _legExchDN = "x500:" & _legExchDN
                            If Logic.DoCheckForDupeProxyAddresses(SrcContactObject, targetGc, DupeIssue, True, _legExchDN) Then
                                Dim tmpMessage As String = "Duplicate object found matching one or more ProxyAddresses and/or legacyExchangeDN for contact " & GetStringProp(SrcContactObject, "distinguishedName", vbCr) & ". Duplicate object: " & DupeIssue
                                BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, tmpMessage))
                                Selection.Value.Status = ObjectStatus.HasIssues
                                Selection.Value.LastScanNotes = tmpMessage
                                GoTo NextItem
                            End If
                        Catch ex As Exception
                            Dim TmpMessage As String = "Error searching target for duplicate ProxyAddresses for contact user " & GetStringProp(SrcContactObject, "distinguishedName", vbCr) & ". Error:" & ex.ToString
                            BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, TmpMessage))
                            Selection.Value.Status = ObjectStatus.HasIssues
                            Selection.Value.LastScanNotes = TmpMessage
                            GoTo NextItem
                        End Try
                    End If

                    ' altRecipientBL lists the objects that name this contact as their alternate
                    ' recipient. A non-empty array fails the scan, and the message lists the
                    ' non-empty DNs separated by spaces.
                    Dim CheckAltRecepientBL As Object = GetProp(SrcContactObject, "altRecipientBL", True)

                    If CheckAltRecepientBL IsNot Nothing AndAlso IsArray(CheckAltRecepientBL) AndAlso CType(CheckAltRecepientBL, Array).Length <> 0 Then
                        Dim tmpMessage As String = "The contact object is listed as an alternate recipient (not supported) on the following object(s): "
                        For Each _Dnent As String In CType(CheckAltRecepientBL, Array)
                            If _Dnent <> String.Empty Then tmpMessage &= " " & _Dnent & " "
                        Next
                        BGW.ReportProgress(543, New BGWReportError(Selection.Value.ScanListViewItem, tmpMessage))
                        Selection.Value.Status = ObjectStatus.HasIssues
                        Selection.Value.LastScanNotes = tmpMessage
                        GoTo NextItem

                    End If

                    ' Code 22 carries the contact's scan list item when all checks passed, or when
                    ' a Ready contact was skipped. A rescan therefore re-checks only Pending and
                    ' failed contacts.
                    BGW.ReportProgress(22, Selection.Value.ScanListViewItem) 'OK
                    Selection.Value.Status = ObjectStatus.Ready
                Else
                    'IF ALREADY SCANNED, SKIP
                    BGW.ReportProgress(22, Selection.Value.ScanListViewItem)
                End If
' Every path for a contact ends here. The loaded entry is closed, and cancellation is checked only
' between contacts, so the current contact always finishes. Then code 6868 carries fresh counts
' and 7777 is reported without data.
NextItem:
                If SrcContactObject IsNot Nothing Then
                    SrcContactObject.Close()
                    SrcContactObject.Dispose()
                End If
                If BGW.CancellationPending Then Exit Sub
                BGW.ReportProgress(6868, DoScanCounts())
                BGW.ReportProgress(7777)
                ' Sleep(0) gives up the rest of the time slice so other threads can run between
                ' contacts.
                System.Threading.Thread.Sleep(0)
            Next
        Catch ex As Exception
            ' Any exception not caught by a per-check handler is reported as code 999 and ends the
            ' scan.
            BGW.ReportProgress(999, ex.ToString)
            Exit Sub
        End Try
        Try
            ' The catalog entry is released only when the loop finishes normally. Errors raised
            ' while closing it are ignored.
            Call targetGc.Close()
            Call targetGc.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Counts statuses into a new ScanStats. For example, Pending, Ready, HasIssues and Ready give
    ''' HaveIssue 1, Pending 1 and Ready 2. Statuses other than these three are not counted. It is
    ''' called both when refreshing the view and from the scan loop on the worker thread.
    ''' </summary>
    Private Function DoScanCounts() As ScanStats
        Dim _Count As New ScanStats
        For Each Selection As KeyValuePair(Of Guid, ContactSelection) In _SelectedItems
            Select Case Selection.Value.Status
                Case ObjectStatus.HasIssues : _Count.HaveIssue += 1
                Case ObjectStatus.Pending : _Count.Pending += 1
                Case ObjectStatus.Ready : _Count.Ready += 1
            End Select
        Next
        Return _Count
    End Function

End Class
