' Fills the account picker's grid from a directory search and drives the location tree popup, the
' type filter and the selection state of the OK button. LoadContentsFromSearch runs _dss, turns
' each result into a dsMain row keyed by a Guid, and records that Guid and the object's type in
' _loadedObjectTypes so later loads and AddSearchRows can find it. The Guid is the objectGuid or,
' on 5.5 directories, one built from the hash of the lowercased path, and AddSearchRows builds the
' same key. _searchLoadId lets a newer load stop an older one that is still pumping messages
' through DoEvents. Groups found while both group and subcontainer boxes are checked are loaded
' afterwards through LoadContents.
Imports System.Collections.Generic
Imports System.DirectoryServices
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinMaskedEdit
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinToolTip
Imports Infragistics.Win.ValueListItem
Imports Infragistics.Win
Imports System.Linq
Imports Ellerix.Controls.ADTree
Imports Ellerix.Windows.Security.Principal

Partial Public Class frmAccountPicker : Inherits ComponentFactory.Krypton.Toolkit.KryptonForm
    ''' <summary>
    ''' Holds the DNs of the groups being expanded on the current recursion path, compared
    ''' case-insensitively, so a cycle such as A in B in A ends instead of recursing forever.
    ''' </summary>
    Private ReadOnly _expandingGroups As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Raised by each LoadContentsFromSearch call; a running load keeps its own copy and stops once
    ''' the two differ.
    ''' </summary>
    Private _searchLoadId As Integer
    ''' <summary>
    ''' Returns the member DNs of the group and, depth first, the DNs inside nested groups, with a
    ''' nested group's own DN placed before its members; duplicates are kept, so a user in two
    ''' nested groups appears twice.
    ''' </summary>
    Private Function ExpandGroup(ByVal group As DirectoryEntry) As String()
        Dim groupMembers As New List(Of String)
        Dim members = group.Properties("member").Value

        ' A group with no members has no "member" value, which gives an empty array.
        If members Is Nothing Then Return New String() {}

        ' A single member comes back as a plain String rather than an array, so it is wrapped to
        ' let one loop handle both shapes.
        If Not TypeOf members Is Array Then
            members = New String() {CType(members, String)}
        End If

        For Each member As String In CType(members, IEnumerable)
            groupMembers.Add(member)
            ' The member is bound as its own entry so that its schema class can be read; the Using
            ' releases it after any recursion.
            Using groupde As DirectoryEntry = CloneDirEntry(_dse, member)
                Try
                    'Some orgs put groups inside groups, make sure we get every user contained inside a group, even if it's inside another group
                    If (groupde.SchemaClassName.Equals("group", StringComparison.OrdinalIgnoreCase) OrElse groupde.SchemaClassName.Equals("groupofnames", StringComparison.OrdinalIgnoreCase)) AndAlso _expandingGroups.Add(member) Then
                        Try
                            groupMembers.AddRange(ExpandGroup(groupde))
                        Finally
                            ' Removing the DN after recursion makes the guard path-based: if
                            ' groups B and C both contain D, D is expanded once under each.
                            _expandingGroups.Remove(member)
                        End Try
                    End If
                Catch ex As Exception
                    ' group member permission or schma issue, or other invalid subcontainer
                End Try
            End Using
        Next

        Return groupMembers.ToArray
    End Function

    ''' <summary>
    ''' Loads the search results into dsMain, skipping objects already present, and runs until the
    ''' results end, the user cancels or a newer load starts.
    ''' </summary>
    Private Sub LoadContentsFromSearch()
        Dim groups As New List(Of String)
        _searchLoadId += 1
        Dim loadId As Integer = _searchLoadId
        ' The wait cursor covers only FindAll and is restored as soon as the results arrive.
        Dim cur As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        Try
            Using dsrc = _dss.FindAll()
                Cursor.Current = cur
                ' Exit Sub here still runs the Finally block, so the flags are reset and binding
                ' notifications resumed.
                If dsrc.Count = 0 Then Exit Sub

                ' More than 1000 results show progress and a cancel button even when subcontainers
                ' are off.
                If dsrc.Count > 1000 Then
                    progressSubcontainers.Maximum = dsrc.Count
                    progressSubcontainers.Value = 0
                    btnCancelSubcontainerLoad.Show()
                    progressSubcontainers.Show()
                End If

                ' In this single-line If, every colon-separated statement depends on
                ' chkSubcontainers, and both disable statements also need more than 250 results.
                If chkSubcontainers.Checked Then progressSubcontainers.Value = 0 : progressSubcontainers.Show() : btnCancelSubcontainerLoad.Show() : Application.DoEvents() : progressSubcontainers.Maximum = dsrc.Count - 1 : If dsrc.Count > 250 Then gridMain.Enabled = False : grpTasks.Enabled = False

                Dim st As Long = Now.Ticks
                Dim ts As Long = Now.Ticks
                _contentsLoading = True

                For i As Integer = 0 To dsrc.Count - 1
                    If _cancelSubcontainerLoad OrElse loadId <> _searchLoadId Then Exit For
                    If progressSubcontainers.Visible Then progressSubcontainers.IncrementValue(1)

                    ' 5,000,000 ticks is half a second; at that interval notifications are resumed
                    ' so the grid shows new rows, DoEvents lets the cancel button and other clicks
                    ' run, and notifications are suspended again.
                    If Now.Ticks - st > 5000000 Then dsMain.ResumeBindingNotifications() : Application.DoEvents() : st = Now.Ticks : dsMain.SuspendBindingNotifications()
                    ' DoEvents may have started a new load, so the id is checked again before this
                    ' row is built.
                    If loadId <> _searchLoadId Then Exit For


                    Dim dn As String = dsrc(i).Properties("distinguishedname")(0)
                    ' The container being browsed is not listed under itself, and excluded DNs are
                    ' matched on their lowercased form.
                    If dn.Equals(AdTree.SelectedNode.DistinguishedName, StringComparison.OrdinalIgnoreCase) OrElse _PublicItems._excludedDNs.ContainsKey(dn.ToLower) Then Continue For

                    Dim tmpGuid As New List(Of Byte)

                    ' 5.5 objects have no objectGuid here, so four hash bytes plus twelve zero
                    ' bytes make a 16-byte key; a hash of 0x01020304 gives 04 03 02 01 followed by
                    ' zeros.
                    If AdTree.DirectoryIs55 Then
                        'On 5.5, we depend on the unique LDAP path of the object for uniqueness
                        tmpGuid.AddRange(BitConverter.GetBytes(dsrc(i).Path.ToLower.GetHashCode))
                        tmpGuid.AddRange(New Byte(11) {})
                        ' Objects already loaded are skipped, so repeated or nested loads do not
                        ' duplicate rows.
                        If _loadedObjectTypes.ContainsKey(New Guid(tmpGuid.ToArray)) Then Continue For
                    Else
                        If _loadedObjectTypes.ContainsKey(New Guid(DirectCast(dsrc(i).Properties("objectGuid")(0), Byte()))) Then Continue For
                    End If


                    Dim row As UltraDataRow = dsMain.Rows.Add()
                    For Each col As UltraGridColumn In gridMain.DisplayLayout.Bands(0).Columns
                        ' ObjectType is always filled; other columns only when visible and bound,
                        ' while location, hidden, disabled and isdeleted are handled by the
                        ' branches below.
                        If col.Key = "ObjectType" OrElse (col.Key.ToLower <> "location" AndAlso col.Key.ToLower <> "hidden" AndAlso col.Key.ToLower <> "disabled" AndAlso col.Key.ToLower <> "isdeleted" AndAlso Not col.Hidden AndAlso col.IsBound) Then

                            For Each prop As String In dsrc(i).Properties.PropertyNames
                                ' The column Tag holds the attribute name; a column whose
                                ' attribute the result lacks stays empty.
                                If prop.Equals(col.Tag.ToString, StringComparison.OrdinalIgnoreCase) Then


                                    ' The type column gets a derived type name, which needs a
                                    ' bound entry for SchemaClassName.
                                    If prop.Equals("objectclass", StringComparison.OrdinalIgnoreCase) Then

                                        Using di As DirectoryEntry = dsrc(i).GetDirectoryEntry
                                            If AdTree.DirectoryIs55 Then
                                                Dim objClass As String = di.Properties("objectclass")(0)
                                                ' On 5.5 the raw object class is mapped to the
                                                ' picker's type names; any other class falls through
                                                ' to its lowercased schema class name.
                                                If objClass.Equals("organizationalPerson", StringComparison.OrdinalIgnoreCase) Then
                                                    row(col.Key) = "mailboxuser"
                                                ElseIf objClass.Equals("remote-address", StringComparison.OrdinalIgnoreCase) Then
                                                    row(col.Key) = "contact"
                                                ElseIf objClass.Equals("groupofnames", StringComparison.OrdinalIgnoreCase) Then
                                                    row(col.Key) = "group"
                                                ElseIf objClass.Equals("public-folder", StringComparison.OrdinalIgnoreCase) Then
                                                    row(col.Key) = "publicfolder"
                                                Else
                                                    If chkGroupsAsContainers.Checked AndAlso chkSubcontainers.Checked AndAlso di.SchemaClassName = "group" Then groups.Add(dsrc(i).Properties("distinguishedName")(0))
                                                    row(col.Key) = di.SchemaClassName.ToLower
                                                End If
                                            Else
                                                ' Count is used as a Boolean, so nonzero means
                                                ' present; a user with mailnickname and
                                                ' targetaddress but no msexchhomeservername becomes
                                                ' "mailuser".
                                                If di.SchemaClassName = "user" AndAlso dsrc(i).Properties("mailnickname").Count Then
                                                    If dsrc(i).Properties("msexchhomeservername").Count Then
                                                        row(col.Key) = "mailboxuser"
                                                    ElseIf dsrc(i).Properties("targetaddress").Count Then
                                                        row(col.Key) = "mailuser"
                                                    Else
                                                        row(col.Key) = "user"
                                                    End If
                                                Else
                                                    ' Groups are only collected for later loading while
                                                    ' both checkboxes are ticked.
                                                    If chkGroupsAsContainers.Checked AndAlso chkSubcontainers.Checked AndAlso di.SchemaClassName = "group" Then groups.Add(dsrc(i).Properties("distinguishedName")(0))
                                                    row(col.Key) = di.SchemaClassName.ToLower
                                                End If

                                            End If


                                        End Using

                                    Else


                                        If dsrc(i).Properties(col.Tag.ToString).Count Then
                                            If prop.Equals("assoc-nt-account", StringComparison.OrdinalIgnoreCase) Then

                                                Dim stb As New System.Text.StringBuilder()
                                                Dim buf As New List(Of Byte)
                                                Dim assocntact() As Byte = DirectCast(dsrc(i).Properties("assoc-nt-account")(0), Byte())

                                                ' The attribute holds the SID as hex text, so each
                                                ' pair of characters becomes one byte; the
                                                ' characters '0' and '1' give 0x01.
                                                For rc As Integer = 0 To assocntact.Length - 1 Step 2
                                                    buf.Add(Byte.Parse(Chr(assocntact(rc)) + Chr(assocntact(rc + 1)), System.Globalization.NumberStyles.HexNumber))
                                                Next
                                                Try
                                                    row(col.Key) = New Security.Principal.SecurityIdentifier(buf.ToArray, 0).Translate(GetType(System.Security.Principal.NTAccount)).ToString
                                                Catch ex As Exception
                                                    ' A SID that cannot be translated shows the
                                                    ' exception message in the cell instead of aborting
                                                    ' the load.
                                                    row(col.Key) = ex.Message
                                                End Try

                                            Else
                                                ' A single value is stored as it is; several values
                                                ' are joined with a CRLF after each, including the
                                                ' last.
                                                If dsrc(i).Properties(col.Tag.ToString).Count = 1 Then
                                                    row(col.Key) = dsrc(i).Properties(col.Tag.ToString)(0)
                                                Else
                                                    row(col.Key) = ""
                                                    For Each val As Object In dsrc(i).Properties(col.Tag.ToString)
                                                        row(col.Key) &= val.ToString & vbCrLf
                                                    Next
                                                End If
                                            End If

                                        End If
                                        ' The column is filled, so no more property names are
                                        ' scanned.
                                        Exit For

                                    End If

                                End If
                            Next

                        ElseIf col.Key.Equals("location", StringComparison.OrdinalIgnoreCase) Then
                            For Each prp As String In dsrc(i).Properties.PropertyNames
                                If prp.Equals("distinguishedname", StringComparison.OrdinalIgnoreCase) Then
                                    ' The location column shows the object's full DN.
                                    row("location") = dsrc(i).Properties("distinguishedname")(0)
                                    Exit For
                                End If
                            Next
                        ElseIf col.Key = "isdeleted" Then
                            For Each prp As String In dsrc(i).Properties.PropertyNames
                                ' Deleted, hidden and disabled cells are set only when the flag is
                                ' present and true; otherwise they are left unset.
                                If prp.Equals("is-deleted", StringComparison.OrdinalIgnoreCase) AndAlso dsrc(i).Properties("is-deleted")(0) = True Then
                                    row("isdeleted") = True
                                    Exit For
                                End If
                            Next
                        ElseIf col.Key = "hidden" Then
                            For Each prp As String In dsrc(i).Properties.PropertyNames
                                If prp.Equals("hide-from-address-book", StringComparison.OrdinalIgnoreCase) AndAlso dsrc(i).Properties("hide-from-address-book")(0) = True Then
                                    row("hidden") = True
                                    Exit For
                                ElseIf prp.Equals("msExchHideFromAddressLists", StringComparison.OrdinalIgnoreCase) AndAlso dsrc(i).Properties("msExchHideFromAddressLists")(0) = True Then
                                    row("hidden") = True
                                    Exit For
                                End If
                            Next
                        ElseIf col.Key = "disabled" Then
                            For Each prp As String In dsrc(i).Properties.PropertyNames
                                ' Bit 2 of userAccountControl marks a disabled account, so 514
                                ' (512 + 2) sets the flag and 512 does not.
                                If prp.Equals("useraccountcontrol", StringComparison.OrdinalIgnoreCase) AndAlso (dsrc(i).Properties("useraccountcontrol")(0) And 2) = 2 Then
                                    row("disabled") = True
                                    Exit For
                                End If
                            Next
                        End If
                    Next

                    ' The Guid goes both into row.Tag and into _loadedObjectTypes, and the earlier
                    ' ContainsKey check keeps this Add from meeting a duplicate key.
                    If AdTree.DirectoryIs55 Then
                        row.Tag = New Guid(tmpGuid.ToArray)
                        _loadedObjectTypes.Add(row.Tag, row("ObjectType"))
                    Else
                        row.Tag = New Guid(DirectCast(dsrc(i).Properties("objectGuid")(0), Byte()))
                        _loadedObjectTypes.Add(row.Tag, row("ObjectType"))
                    End If

                    Dim ts2 As Long = Now.Ticks

                Next
            End Using
            ' Collected groups are loaded only if no newer search has started meanwhile.
            If chkGroupsAsContainers.Checked AndAlso chkSubcontainers.Checked AndAlso loadId = _searchLoadId Then
                For Each group As String In groups
                    LoadContents(True, "", group, TriState.UseDefault)
                Next
            End If
        Finally
            _contentsLoading = False
            _viewIsFromStreamLoad = False
            ' The cancel flag is cleared so that the next load is not stopped at once.
            _cancelSubcontainerLoad = False
            dsMain.ResumeBindingNotifications()

        End Try
    End Sub

    ''' <summary>
    ''' Handles both the button and the label: the tree takes the label's width and pops up just
    ''' below it, in screen coordinates.
    ''' </summary>
    Private Sub btnShowTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowTree.Click, lblCurLocation.Click

        AdTree.Width = lblCurLocation.Width
        Dim loc As Point = lblCurLocation.RectangleToScreen(lblCurLocation.ClientRectangle).Location
        loc.Offset(0, lblCurLocation.Height)
        popTree.Show(lblCurLocation, loc)
        AdTree.Focus()
    End Sub

    Private Sub AdTree_LostFocus() Handles AdTree.LostFocus
        AdTree.Hide()
        ' Shows the chosen node in the label; the content reload happens in popTree_Closed.
        lblCurLocation.Text = AdTree.SelectedNode.Text
        lblCurLocation.Focus()
    End Sub

    Private Sub AdTree_SelectionChanged(ByVal sender As System.Object, ByVal e As SelectionChangedArgs) Handles AdTree.SelectionChanged
        AdTree.Hide()
        lblCurLocation.Text = e.SelectedNode.Text
        lblCurLocation.Focus()
    End Sub

    Private Sub btnShowTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowTypes.Click
        ' A cancelled dialog leaves the type filter and the grid as they were.
        If _types.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        lblTypes.Text = _types.ToString
        LoadContents(False, "", "", TriState.UseDefault)
    End Sub

    Private Sub lblTypes_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTypes.MouseDoubleClick
        btnShowTypes.PerformClick()
    End Sub

    Private Sub lblTypes_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTypes.MouseHover
        ' The tooltip repeats the label's full type text.
        tipsMain.SetUltraToolTip(sender, New UltraToolTipInfo(lblTypes.Text, ToolTipImage.Default, "", DefaultableBoolean.True))
        tipsMain.ShowToolTip(sender)
    End Sub
    Private Sub frmAccountPicker_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub frmAccountPicker_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' While the caption is shown, the main panel and the filter are disabled.
        If _PublicItems.ShowCaptionOnShow Then
            grpCaption.ValuesPrimary.Heading = _PublicItems.CaptionHeader
            lblCaption.Text = _PublicItems.CaptionDetail
            grpCaption.Visible = True
            pnlMain.Enabled = False
            grpFilter.Enabled = False
        Else
            grpCaption.Visible = False
            pnlMain.Enabled = True
            grpFilter.Enabled = True
        End If
    End Sub

    Private Sub popTree_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles popTree.Closed
        ' Contents reload only when the selected node differs from the one last loaded, and
        ' _lastNode is updated after the reload.
        If Not _lastNode Is AdTree.SelectedNode Then
            LoadContents(False, "", "", TriState.UseDefault)
            lblCurLocation.Focus()
            _lastNode = AdTree.SelectedNode
            _lastNode.BringIntoView()
        End If
    End Sub

    Private Sub gridMain_AfterRowInsert(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.RowEventArgs) Handles gridMain.AfterRowInsert
        ' OK is enabled only while at least one row is selected.
        btnOK.Enabled = (gridMain.Selected.Rows.Count > 0)
    End Sub

    Private Sub gridMain_AfterRowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridMain.AfterRowsDeleted
        btnOK.Enabled = (gridMain.Selected.Rows.Count > 0)
    End Sub

    Private Sub gridMain_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles gridMain.AfterSelectChange
        statMain.Text = "Total objects: " & dsMain.Rows.Count & " | Total Selected Objects: " & gridMain.Selected.Rows.Count
        btnOK.Enabled = (gridMain.Selected.Rows.Count > 0)
    End Sub

    ''' <summary>
    ''' Reruns the search and, for each result whose key is in selObjs, adds a row to selRows;
    ''' propkeys maps lowercased attribute names to column keys and must hold every name the search
    ''' returns.
    ''' </summary>
    Private Sub AddSearchRows(ByVal selObjs As Dictionary(Of Guid, String), ByVal selRows As UltraDataSource, ByVal propkeys As Dictionary(Of String, String))
        With selRows
            Using dsrc = _dss.FindAll()
                For Each sr As SearchResult In dsrc
                    Dim objGUID As Guid
                    If AdTree.DirectoryIs55 Then
                        ' Builds the same hash-based key as LoadContentsFromSearch, so lookups
                        ' into _loadedObjectTypes match.
                        objGUID = New Guid(sr.Path.ToLower.GetHashCode(), 0, 0, New Byte(7) {})
                    Else
                        objGUID = New Guid(DirectCast(sr.Properties("objectGuid")(0), Byte()))
                    End If

                    If selObjs.ContainsKey(objGUID) Then

                        'add row, add props, continue to next selected row
                        Dim row As UltraDataRow = .Rows.Add
                        ' Relies on the object having been loaded earlier, since the type comes
                        ' from _loadedObjectTypes.
                        row("Object Type") = _loadedObjectTypes(objGUID)
                        For Each prop As String In sr.Properties.PropertyNames
                            If prop.Equals("assoc-nt-account", StringComparison.OrdinalIgnoreCase) Then
                                Dim stb As New System.Text.StringBuilder()
                                Dim buf As New List(Of Byte)
                                Dim assocntact() As Byte = DirectCast(sr.Properties("assoc-nt-account")(0), Byte())

                                For rc As Integer = 0 To assocntact.Length - 1 Step 2
                                    buf.Add(Byte.Parse(Chr(assocntact(rc)) + Chr(assocntact(rc + 1)), System.Globalization.NumberStyles.HexNumber))
                                Next
                                Try
                                    row(propkeys(prop.ToLower)) = New Security.Principal.SecurityIdentifier(buf.ToArray, 0).Translate(GetType(System.Security.Principal.NTAccount)).ToString
                                Catch ex As Exception
                                    row(propkeys(prop.ToLower)) = ex.Message

                                End Try

                            ElseIf prop.Equals("samaccountname", StringComparison.OrdinalIgnoreCase) Then
                                ' The logon name is written as NetBIOS domain, backslash, then the
                                ' account name.
                                row(propkeys("samaccountname")) = Ellerix.Migration.Staging.LDAP.Common.GetNetBIOSDomainNameFromDirObject(_dse, sr.Path) & "\" & Ellerix.Migration.Staging.LDAP.Common.GetSRStringProp(sr, "samaccountname")
                            ElseIf prop.Equals("adspath", StringComparison.OrdinalIgnoreCase) Then
                                row(propkeys("adspath")) = sr.Path
                            Else
                                row(propkeys(prop.ToLower)) = Ellerix.Migration.Staging.LDAP.Common.GetSRProp(sr, prop)
                            End If
                        Next
                    End If
                Next
            End Using
        End With
    End Sub

    ''' <summary>
    ''' Maps attribute names to captions; several attributes share one caption (cn and displayname
    ''' both give "Display Name"), and an unknown name such as "title" is returned unchanged.
    ''' </summary>
    Private Function PropnameToCaption(ByVal prop As String) As String
        Select Case prop.ToLower
            Case "distinguishedname"
                Return "Distinguished Name"
            Case "sn"
                Return "Last Name"
            Case "givenname"
                Return "First Name"
            Case "cn", "displayname"
                Return "Display Name"
            Case "proxyaddresses", "othermailbox"
                Return "Email Addresses"
            Case "mail"
                Return "Primary SMTP"
            Case "uid", "mailnickname"
                Return "Mail Alias"
            Case "rdn", "name"
                Return "Object Name"
            Case "assoc-nt-account", "samaccountname"
                Return "Logon Name"
            Case Else
                Return prop
        End Select
    End Function

End Class
