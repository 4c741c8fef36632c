' Event handlers for the account picker's object list. They shade sorted columns, reload the
' listing when the column chooser changes the visible columns, and turn filter box text into a
' name filter. They also select, invert and export grid rows, and load a pasted list line by line.
' Most handlers end by calling LoadContents(False, "", "", TriState.UseDefault), so any change to
' search scope, filter or columns is followed by a fresh listing. Shared state includes _dss
' (search scope), _previousFilter, dsMain (the rows), and _loadedObjectTypes, which maps each
' loaded object's Guid to its type and is how pasted entries are de-duplicated.
Imports System
Imports System.Collections.Generic
Imports System.DirectoryServices
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Security.Principal
Imports System.Windows.Forms

Imports Ellerix.Classes
Imports Ellerix.Migration.Staging
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors

Partial Public Class frmAccountPicker
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

#Region " Member Variables "
#End Region

#Region " Controls "
#End Region

#Region " Column Chooser Evented Fixes "
    ''' <summary>
    ''' Only band 0 is checked. Each column showing an ascending or descending indicator gets a
    ''' light diagonal gradient. Every other column has its cell appearance reset, so shading never
    ''' lingers on a column that is no longer sorted.
    ''' </summary>
    Private Sub gridMain_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles gridMain.AfterSortChange
        For Each oColumn As UltraGridColumn In gridMain.DisplayLayout.Bands(0).Columns
            If Not oColumn.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.None Then
                oColumn.CellAppearance.BackColor = System.Drawing.Color.FromArgb(245, 245, 245)
                oColumn.CellAppearance.BackColor2 = System.Drawing.Color.White
                oColumn.CellAppearance.BorderColor = Color.WhiteSmoke
                oColumn.CellAppearance.BorderColor2 = Color.WhiteSmoke
                oColumn.CellAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.BackwardDiagonal
            Else
                oColumn.CellAppearance.Reset()
            End If
        Next oColumn
    End Sub
#End Region

#Region " Column Chooser Routines "
    ''' <summary>
    ''' Each time the dialog opens it gets a FormClosing handler, which ColChooseClosed removes
    ''' again. The dialog's Tag receives a snapshot of the visible columns, to be compared when it
    ''' closes.
    ''' </summary>
    Private Sub gridMain_BeforeColumnChooserDisplayed(sender As Object, e As BeforeColumnChooserDisplayedEventArgs) Handles gridMain.BeforeColumnChooserDisplayed
        With e.Dialog.ColumnChooserControl.DisplayLayout.Override
            AddHandler CType(e.Dialog, System.Windows.Forms.Form).FormClosing, AddressOf ColChooseClosed

            .RowSelectorAppearance.BorderColor = Color.Transparent
            .RowSelectorAppearance.BorderColor2 = Color.Transparent
            .RowSelectorAppearance.BorderColor3DBase = Color.Transparent
            .RowAppearance.BorderColor = Color.Transparent
            .BorderStyleRow = Infragistics.Win.UIElementBorderStyle.None
            .BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
            .BorderStyleRowSelector = Infragistics.Win.UIElementBorderStyle.None
            .RowAppearance.FontData.Underline = Infragistics.Win.DefaultableBoolean.False

            ' Keys are lower-cased and sorted so the snapshot ignores column order. For example,
            ' visible columns Name and Location give "location,name" whichever comes first on
            ' screen.
            Dim colTracker As New List(Of String)
            For Each oColumn As UltraGridColumn In gridMain.DisplayLayout.Bands(0).Columns
                If Not oColumn.Hidden Then colTracker.Add(oColumn.Key.ToLower)
            Next
            colTracker.Sort()
            e.Dialog.Tag = String.Join(",", colTracker.ToArray())
        End With
    End Sub

    ''' <summary>
    ''' The visible-column snapshot is rebuilt exactly as in BeforeColumnChooserDisplayed and
    ''' compared with the one stored in the dialog's Tag. The listing is reloaded only when the set
    ''' of visible columns actually changed.
    ''' </summary>
    Private Sub ColChooseClosed(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        With CType(sender, ColumnChooserDialog)
            Try
                ' Any failure while detaching is swallowed so the comparison below still runs.
                RemoveHandler CType(sender, System.Windows.Forms.Form).FormClosing, AddressOf ColChooseClosed
            Catch ex As Exception
            End Try
            Dim colTracker As New List(Of String)
            For Each oColumn As UltraGridColumn In gridMain.DisplayLayout.Bands(0).Columns
                If Not oColumn.Hidden Then colTracker.Add(oColumn.Key.ToLower)
            Next
            colTracker.Sort()
            ' Tag is typed Object, so this comparison is late-bound. Equal strings mean only the
            ' column order changed, or nothing did, and no reload happens.
            If String.Join(",", colTracker.ToArray) <> .Tag Then
                LoadContents(False, "", "", TriState.UseDefault)
            End If
        End With
    End Sub
#End Region

#Region " Current Location Labels "
    ''' <summary>
    ''' While the location label has focus, its group box and text take the system highlight
    ''' colours, making keyboard focus visible on a non-editable control.
    ''' </summary>
    Private Sub lblCurLocation_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCurLocation.GotFocus
        grpCurLocation.StateCommon.Back.Color1 = SystemColors.Highlight
        lblCurLocation.StateCommon.ShortText.Color1 = SystemColors.HighlightText
    End Sub

    ''' <summary>
    ''' Assigning Nothing to a Color gives Color.Empty, which clears the overrides set in GotFocus.
    ''' </summary>
    Private Sub lblCurLocation_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCurLocation.LostFocus
        grpCurLocation.StateCommon.Back.Color1 = Nothing
        lblCurLocation.StateCommon.ShortText.Color1 = Nothing
    End Sub
#End Region

#Region " Subcontainer "
    ''' <summary>
    ''' Checked searches the whole subtree below the current location; unchecked searches only its
    ''' direct children. DoEvents lets pending messages, such as the checkbox repaint, run before
    ''' the reload, which may be slow.
    ''' </summary>
    Private Sub chkSubcontainers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSubcontainers.CheckedChanged
        If chkSubcontainers.Checked Then
            _dss.SearchScope = SearchScope.Subtree
        Else
            _dss.SearchScope = SearchScope.OneLevel
        End If
        Application.DoEvents()
        Me.LoadContents(False, "", "", TriState.UseDefault)
    End Sub
#End Region

#Region " Filtering, Formatting, Incremental Search "
    ''' <summary>
    ''' The "apply" button wraps plain text into a name filter, using rdn for Exchange 5.5 and name
    ''' otherwise. "smith" becomes "name=*smith*"; "sm*th" already has a wildcard and becomes
    ''' "name=sm*th". Text containing "=" is passed through unchanged. Any other button clears the
    ''' box. Both paths reload.
    ''' </summary>
    Private Sub txtFilter_EditorButtonClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs) Handles txtFilter.EditorButtonClick
        If e.Button.Key = "apply" Then
            If Not txtFilter.Text.Contains("=") Then
                If txtFilter.Text.Contains("*") Then
                    txtFilter.Text = IIf(AdTree.DirectoryIs55, "rdn=", "name=") & txtFilter.Text
                Else
                    txtFilter.Text = IIf(AdTree.DirectoryIs55, "rdn=*", "name=*") & txtFilter.Text & "*"
                End If
            End If
        Else
            txtFilter.Clear()
        End If
        Me.LoadContents(False, "", "", TriState.UseDefault)
    End Sub

    ''' <summary>
    ''' KeyPreview and AcceptButton are switched off while typing, so Enter and Escape reach
    ''' txtFilter_KeyUp instead of the form's own key handling or the OK button. txtFilter_Leave
    ''' restores both.
    ''' </summary>
    Private Sub txtFilter_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilter.Enter
        Me.KeyPreview = False
        Me.AcceptButton = Nothing
    End Sub

    ''' <summary>
    ''' An emptied box triggers a reload only if _previousFilter holds an earlier filter, so
    ''' keystrokes in an empty box don't reload needlessly.
    ''' </summary>
    Private Sub txtFilter_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFilter.KeyUp
        If txtFilter.TextLength = 0 Then
            If Not String.IsNullOrEmpty(_previousFilter) Then Me.LoadContents(False, "", "", TriState.UseDefault)
            Exit Sub
        End If
        If e.KeyCode = Keys.Enter Then
            ' Same wrapping rule as the apply button: plain text gets "*" on both sides, text with
            ' its own "*" only gets the attribute prefix, and text with "=" is used as typed.
            If Not txtFilter.Text.Contains("=") Then
                If txtFilter.Text.Contains("*") Then
                    txtFilter.Text = IIf(AdTree.DirectoryIs55, "rdn=", "name=") & txtFilter.Text
                Else
                    txtFilter.Text = IIf(AdTree.DirectoryIs55, "rdn=*", "name=*") & txtFilter.Text & "*"
                End If
            End If
            ' The applied text is remembered before reloading. The empty-box check above relies on
            ' it.
            _previousFilter = txtFilter.Text
            Me.LoadContents(False, "", "", TriState.UseDefault)
        ElseIf e.KeyCode = Keys.Escape Then
            txtFilter.Clear()
            ' Escape clears both the box and the remembered filter, so later key presses in the
            ' now-empty box don't reload again.
            _previousFilter = txtFilter.Text
            Me.LoadContents(False, "", "", TriState.UseDefault)
        End If
    End Sub

    Private Sub txtFilter_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilter.Leave
        Me.KeyPreview = True
        Me.AcceptButton = btnOK
    End Sub

    ''' <summary>
    ''' TextLength is an Integer converted to Boolean: zero hides both right-hand buttons and any
    ''' text shows them.
    ''' </summary>
    Private Sub txtFilter_ValueChanged(sender As Object, e As EventArgs) Handles txtFilter.ValueChanged
        txtFilter.ButtonsRight(0).Visible = txtFilter.TextLength
        txtFilter.ButtonsRight(1).Visible = txtFilter.TextLength
    End Sub
#End Region

#Region " Grid Tweaks "
    Private Sub chkGroupingPanel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroupingPanel.CheckedChanged
        gridMain.DisplayLayout.GroupByBox.Hidden = Not chkGroupingPanel.Checked
    End Sub
#End Region

#Region " Selection Tools "
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ' GetAllNonGroupByRows returns the data rows inside any groups as well, so Select All
        ' still reaches every object when the grouping panel is in use.
        gridMain.Selected.Rows.AddRange(gridMain.Rows.GetAllNonGroupByRows)
    End Sub

    Private Sub btnSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectNone.Click
        gridMain.Selected.Rows.Clear()
    End Sub

    Private Sub btnInvertSelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInvertSelection.Click
        ' Because of the OrElse short-circuit, the prompt appears only when the data source holds
        ' more than 1000 rows. Inversion goes ahead unless the user answers No. The count is taken
        ' from dsMain, not from the rows visible in the grid.
        If Not dsMain.Rows.Count > 1000 OrElse MsgBox("There are more than 1000 objects in the current listing.  Inverting the selection could take a few minutes while each item is evaluated. " & vbCr & "Continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Slow update") <> MsgBoxResult.No Then
            Dim priorCursor As Cursor = Cursor.Current
            Try
                Cursor.Current = Cursors.WaitCursor
                ' Each data row's selection is flipped one at a time, inside groups too, which is
                ' why large listings are slow.
                For Each oRow As UltraGridRow In gridMain.Rows.GetAllNonGroupByRows
                    oRow.Selected = Not oRow.Selected
                Next oRow
            Finally
                ' Finally puts the earlier cursor back even if a row update throws.
                Cursor.Current = priorCursor
            End Try
        End If
    End Sub
#End Region

#Region " Export List "
    ''' <summary>
    ''' The grid is written as comma-separated text: one header line of column captions, then one
    ''' line per data row. Every field is quoted with embedded quotes doubled, so the caption My
    ''' "Name" becomes "My ""Name""". All band-0 columns are written, hidden ones included.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Using saveDialog As New SaveFileDialog
            With saveDialog
                .AddExtension = True
                .AutoUpgradeEnabled = True
                .DefaultExt = ".txt"
                .FileName = "Objects from " & lblCurLocation.Text & ".txt"
                .Filter = "Text Files (*.txt)|*.txt"
                .FilterIndex = 0
                .OverwritePrompt = True
                .Title = "Select a name and location for the exported data"

                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Using sw As StreamWriter = File.CreateText(.FileName)
                        Dim sb As New StringBuilder
                        For Each oColumn As UltraGridColumn In gridMain.DisplayLayout.Bands(0).Columns
                            sb.Append("""" & oColumn.Header.Caption.Replace("""", """""") & """, ")
                        Next
                        ' Removes the trailing ", " left after the last field.
                        sb.Length -= 2
                        sw.WriteLine(sb.ToString)
                        For Each oRow As UltraGridRow In gridMain.Rows.GetAllNonGroupByRows
                            sb.Length = 0
                            For Each oColumn As UltraGridColumn In gridMain.DisplayLayout.Bands(0).Columns
                                ' Cells are looked up by column key. Convert.ToString turns
                                ' Nothing or DBNull into an empty string. Multi-valued cells keep
                                ' their embedded line breaks inside the quotes.
                                sb.Append("""" & Convert.ToString(oRow.Cells(oColumn.Key).Value).Replace("""", """""") & """, ")
                            Next
                            sb.Length -= 2
                            sw.WriteLine(sb.ToString)
                        Next
                    End Using
                End If
            End With
        End Using
    End Sub
#End Region

#Region " Load From Stream Tools "
    ''' <summary>
    ''' Reads the whole stream, splits it on CrLf and drops blank lines, so the progress bar's
    ''' maximum is the non-blank line count minus one. Each line containing a directory path is
    ''' bound and added as one row. Any other line is treated as a list of names and passed to
    ''' LoadContents as an ambiguous-name search. Rows and the Guid map are cleared first, so a load
    ''' replaces the current listing.
    ''' </summary>
    Private Sub LoadFromStream(ByVal sr As StreamReader, Optional ByVal IncludeSubcontainers As TriState = TriState.UseDefault)
        Dim aLines As String() = sr.ReadToEnd.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        progressImport.Maximum = aLines.Length - 1
        Dim gtGroupsAsContainers As New List(Of String)

        _loadedObjectTypes.Clear()
        dsMain.Rows.Clear()

        For Each aLine As String In aLines
            progressImport.IncrementValue(1)

            Dim curLocation As String = ""
            ' Slash-separated paths such as "/o=Org/ou=Site/cn=Recipients/cn=jdoe" are split on
            ' "/", reversed and comma-joined. The example gives
            ' "cn=jdoe,cn=Recipients,ou=Site,o=Org," and the TrimEnd removes the trailing comma
            ' left by the empty leading segment. The character class covers space through U+00FF.
            If Regex.IsMatch(aLine, "/o=[ -ÿ]+?/ou=[ -ÿ]+?", RegexOptions.IgnoreCase) Then
                curLocation = Regex.Match(aLine, "(?:/[a-z]+?=[ -ÿ]+?(?=/|\W| |$))+", RegexOptions.IgnoreCase).Value
                Dim curLocationArray() As String = curLocation.Split("/"c)
                Array.Reverse(curLocationArray)
                curLocation = String.Join(",", curLocationArray).TrimEnd(","c)
            ElseIf Regex.IsMatch(aLine, "[a-z]{1,2}=[ -ÿ]+(?=,[a-z]{1,2}|$)", RegexOptions.IgnoreCase) Then
                curLocation = Regex.Match(aLine, "[a-z]{1,2}=[ -ÿ]+?(?<=(?:o|dc)=[ -ÿ]+?(?= (?<!\\)|\W|$))", RegexOptions.IgnoreCase).Value
            End If

            If Not String.IsNullOrEmpty(curLocation) Then
                ' The bound entry is disposed at the end of each line. Any exception while reading
                ' it is swallowed, and loading continues with the next line.
                Using tde As DirectoryEntry = Ellerix.Migration.Staging.LDAP.Common.CloneDirEntry(_dse, "/" & curLocation, False)
                    Try
                        Dim seuid As New List(Of Byte)
                        If AdTree.DirectoryIs55 Then
                            '' // For Exchange 5.5 the directory is not examined; the hash code of the lower-cased path serves as a fake id
                            seuid.AddRange(BitConverter.GetBytes(tde.Path.ToLower.GetHashCode))
                            seuid.AddRange(New Byte(11) {}) '' // Zero-out the next 12 bytes
                            If _loadedObjectTypes.ContainsKey(New Guid(seuid.ToArray)) Then
                                aLine = sr.ReadLine
                                Continue For
                            End If
                        ElseIf _loadedObjectTypes.ContainsKey(New Guid(CType(tde.Properties("objectGuid")(0), Byte()))) Then
                            aLine = sr.ReadLine
                            Continue For
                        End If

                        Dim dr As UltraDataRow = dsMain.Rows.Add()
                        For Each oColumn As UltraGridColumn In gridMain.DisplayLayout.Bands(0).Columns
                            ' And binds tighter than OrElse. ObjectType is always filled, even
                            ' when hidden. Any other column is filled from a directory attribute
                            ' only if it is visible and bound and is not one of the four computed
                            ' columns handled in the Else branch.
                            If oColumn.Key = "ObjectType" OrElse Not (oColumn.Key.ToLower = "location" OrElse oColumn.Key.ToLower = "hidden" OrElse oColumn.Key.ToLower = "disabled" OrElse oColumn.Key.ToLower = "isdeleted") AndAlso Not oColumn.Hidden AndAlso oColumn.IsBound Then
                                For Each sPropName As String In tde.Properties.PropertyNames
                                    ' Each column's Tag holds the attribute name it shows, matched
                                    ' case-insensitively against the attributes present on the
                                    ' entry.
                                    If sPropName.Equals(oColumn.Tag.ToString, StringComparison.OrdinalIgnoreCase) Then
                                        If sPropName.Equals("objectclass", StringComparison.OrdinalIgnoreCase) Then
                                            ' Exchange 5.5 classes are mapped to the picker's type
                                            ' names. Any other class falls back to the lower-cased
                                            ' schema class name.
                                            If AdTree.DirectoryIs55 Then
                                                Dim objectClass As String = tde.Properties("objectclass")(0)
                                                If objectClass.Equals("organizationalPerson", StringComparison.OrdinalIgnoreCase) Then
                                                    dr.Item(oColumn.Key) = "mailboxuser"
                                                ElseIf objectClass.Equals("remote-address", StringComparison.OrdinalIgnoreCase) Then
                                                    dr.Item(oColumn.Key) = "contact"
                                                ElseIf objectClass.Equals("groupofnames", StringComparison.OrdinalIgnoreCase) Then
                                                    dr.Item(oColumn.Key) = "group"
                                                ElseIf objectClass.Equals("public-folder", StringComparison.OrdinalIgnoreCase) Then
                                                    dr.Item(oColumn.Key) = "publicfolder"
                                                Else
                                                    ' A group is queued in gtGroupsAsContainers only
                                                    ' when both the groups-as-containers and
                                                    ' subcontainer boxes are checked.
                                                    If chkGroupsAsContainers.Checked AndAlso chkSubcontainers.Checked AndAlso tde.SchemaClassName = "group" Then gtGroupsAsContainers.Add(tde.Properties("distinguishedName")(0))
                                                    dr.Item(oColumn.Key) = tde.SchemaClassName.ToLower
                                                End If
                                            Else   ' 2000 or later
                                                ' A user with a mailNickname is classed by its mail
                                                ' attributes: a home server means "mailboxuser",
                                                ' otherwise a targetAddress means "mailuser",
                                                ' otherwise plain "user". Count converts to Boolean
                                                ' as non-zero.
                                                If tde.SchemaClassName = "user" AndAlso tde.Properties("mailnickname").Count Then
                                                    If tde.Properties("msexchhomeservername").Count Then
                                                        dr.Item(oColumn.Key) = "mailboxuser"
                                                    ElseIf tde.Properties("targetaddress").Count Then
                                                        dr.Item(oColumn.Key) = "mailuser"
                                                    Else
                                                        dr.Item(oColumn.Key) = "user"
                                                    End If
                                                Else
                                                    If chkGroupsAsContainers.Checked AndAlso chkSubcontainers.Checked AndAlso tde.SchemaClassName = "group" Then gtGroupsAsContainers.Add(tde.Properties("distinguishedName")(0))
                                                    dr.Item(oColumn.Key) = tde.SchemaClassName.ToLower
                                                End If
                                            End If
                                        Else
                                            ' An attribute with no values leaves the cell unset
                                            ' and ends the search for this column.
                                            If tde.Properties(oColumn.Tag.ToString).Count = 0 Then Exit For
                                            If sPropName.Equals("assoc-nt-account", StringComparison.OrdinalIgnoreCase) Then
                                                Dim sid As New List(Of Byte)
                                                Dim binsid As Byte() = CType(tde.Properties("assoc-nt-account")(0), Byte())
                                                ' The attribute holds the SID as ASCII hex digits,
                                                ' two bytes per SID byte. The bytes for "0" and "1"
                                                ' give 0x01. The decoded SID is translated to an
                                                ' account name, and any translation error message is
                                                ' stored in the cell.
                                                For v As Integer = 0 To binsid.Length - 1 Step 2
                                                    sid.Add(Byte.Parse(Chr(binsid(v)) & Chr(binsid(v + 1)), NumberStyles.HexNumber))
                                                Next
                                                Try
                                                    dr(oColumn.Key) = (New SecurityIdentifier(sid.ToArray, 0)).Translate(GetType(NTAccount)).ToString
                                                Catch ex As Exception
                                                    dr(oColumn.Key) = ex.Message
                                                End Try
                                            ElseIf tde.Properties(oColumn.Tag.ToString).Count = 1 Then
                                                dr.Item(oColumn.Key) = tde.Properties(oColumn.Tag.ToString)(0)
                                            Else
                                                ' Multiple values are joined, each followed by CrLf.
                                                ' Values "a" and "b" give "a" CrLf "b" CrLf.
                                                dr.Item(oColumn.Key) = ""
                                                For Each sValue In tde.Properties(oColumn.Tag.ToString)
                                                    dr.Item(oColumn.Key) &= sValue.ToString & vbCrLf
                                                Next
                                            End If
                                            ' Stops after the first matching attribute, so each
                                            ' column is filled once.
                                            Exit For
                                        End If
                                    End If
                                Next sPropName
                            Else
                                If oColumn.Key.Equals("location", StringComparison.OrdinalIgnoreCase) Then
                                    ' The location cell holds the lower-cased distinguished name.
                                    dr("location") = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(tde, "distinguishedName", vbCr).ToLower()
                                ElseIf oColumn.Key = "isdeleted" Then
                                    dr("isdeleted") = Ellerix.Migration.Staging.LDAP.Common.GetBooleanProp(tde, "is-deleted")
                                ElseIf oColumn.Key = "hidden" Then
                                    ' The hidden flag comes from a different attribute in Exchange
                                    ' 5.5 than in later directories.
                                    If _theseClassItems.DirectoryIs55 Then
                                        dr("hidden") = Ellerix.Migration.Staging.LDAP.Common.GetBooleanProp(tde, "hide-from-address-book")
                                    Else
                                        dr("hidden") = Ellerix.Migration.Staging.LDAP.Common.GetBooleanProp(tde, "msexchhidefromaddresslists")
                                    End If
                                ElseIf oColumn.Key = "disabled" Then
                                    ' Bit 2 of userAccountControl marks a disabled account. 514
                                    ' (512 + 2) gives True and 512 gives False.
                                    dr("disabled") = ((Ellerix.Migration.Staging.LDAP.Common.GetInt32Prop(tde, "useraccountcontrol") And 2) = 2)
                                End If
                            End If
                        Next
                        ' The Guid used for de-duplication is stored on the row and recorded with
                        ' its type, so later lines for the same object are skipped.
                        If AdTree.DirectoryIs55 Then
                            dr.Tag = New Guid(seuid.ToArray)
                            _loadedObjectTypes.Add(CType(dr.Tag, Guid), dr("ObjectType"))
                        Else
                            dr.Tag = New Guid(CType(tde.Properties("objectGuid")(0), Byte()))
                            _loadedObjectTypes.Add(CType(dr.Tag, Guid), dr("ObjectType"))
                        End If
                    Catch ex As Exception
                    End Try
                End Using
            Else
                ' A line without a path is split on commas, semicolons, pipes and tabs, and each
                ' word has surrounding quotes trimmed.
                Dim aWords() As String = aLine.Split((",;|" & vbTab).ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                Dim s As New StringBuilder
                For Each aWord In aWords
                    aWord = aWord.Trim(Chr(34)) '' We mainly want to trim off quotes from a comma-separated list.
                    ' Words that are blank after removing spaces are dropped.
                    If Not String.IsNullOrEmpty(aWord) AndAlso aWord.Replace(" ", "").Length Then
                        ' Backslash is escaped first so the escapes added for parentheses and NUL
                        ' are not escaped again. "a(b)" becomes "(anr=a\28b\29)".
                        s.Append("(anr=" & aWord.Replace("\", "\5c").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00") & ")")
                    End If
                Next
                ' One LoadContents call per line, OR-ing all its words. "Smith;Doe" gives
                ' "(|(anr=Smith)(anr=Doe))".
                If Not s.Length = 0 Then LoadContents(True, "(|" & s.ToString & ")", "", IncludeSubcontainers)
            End If

            aLine = sr.ReadLine
        Next aLine
        ' Marks the current view as built from a pasted list.
        _viewIsFromStreamLoad = True
    End Sub

    Private Sub btnLoadListFromClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadListFromClipboard.Click
        Using CopyFrom As New frmLoadFromClipboard
            With CopyFrom
                ' For Exchange 5.5 the dialog shows its 5.5 label and hides the subcontainer
                ' option.
                If _theseClassItems.DirectoryIs55 Then
                    .lbl55.Show()
                    .lblNot55.Hide()
                    .chkSubcontainers.Hide()
                End If
                If CopyFrom.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' The pasted text is encoded as UTF-8 into a memory stream so LoadFromStream
                    ' can read it. The dialog's checkbox becomes an explicit TriState.
                    Me.LoadFromStream(New StreamReader(New System.IO.MemoryStream(Encoding.UTF8.GetBytes(.txtDetails.Text))), If(.chkSubcontainers.Checked, TriState.True, TriState.False))
                End If
                .Close()
            End With
        End Using
        ' These run whether or not the dialog was accepted. They refresh the row count, hide the
        ' progress bar and disable OK until a selection is made again.
        statMain.Text = "Total objects: " & dsMain.Rows.Count
        progressImport.Hide()
        btnOK.Enabled = False
    End Sub
#End Region
End Class
