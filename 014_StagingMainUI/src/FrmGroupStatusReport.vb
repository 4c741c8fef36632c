' Shows completed group results for an agreement in a grid, optionally filtered to groups that
' have incomplete members, and exports the visible columns to a tab-separated file. A right-click
' menu on a selected row opens a members report dialog, either for failed members only or for all
' members. It passes that dialog the row's group GUID and display name, the shared DS dataset and
' the ConnectionAgreement. The menu can also open the agreement's log folder. The caller sets the
' public properties before showing the form, because Load reads ShowAllGroupStates to pick the
' filter and headings.
Imports System.ComponentModel
Imports System.Text

Public Class FrmGroupStatusReport

    ''' <summary>
    ''' Read in Load to choose the filter and headings, and in the export to choose the default file
    ''' name.
    ''' </summary>
    Public Property ShowAllGroupStates As Boolean = True   ' true for all completed Groups
                                                    ' false for completed Groups with incomplete Members
    Public Property ConnectionAgreement = Nothing
    ''' <summary>
    ''' Becomes the data source of the members report dialog, and both report menu items do nothing
    ''' while it is Nothing.
    ''' </summary>
    Public Property DS As DS_JobResults = Nothing


    Private Sub FrmGroupStatusReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _ShowAllGroupStates = False Then
            ' The filter uses the bound data's HasIncompleteMembers column, so every remaining row
            ' has it set and the checkbox column is hidden.
            TSGroupResultsBindingSource.Filter = "HasIncompleteMembers = true"
            KryptonHeaderGroup1.ValuesPrimary.Heading = "Groups Status Report (Only Groups with Incomplete Members)"
            HasIncompleteMembersDataGridViewCheckBoxColumn.Visible = False
            KryptonHeaderGroup1.ValuesSecondary.Heading = "Displays completed groups in the selected agreement that have incomplete members"
        Else
            KryptonHeaderGroup1.ValuesPrimary.Heading = "Groups Status Report"

            KryptonHeaderGroup1.ValuesSecondary.Heading = "Displays completed groups status in the selected agreement"
        End If


        ' The count is taken after the filter is applied, so in filtered mode it counts only the
        ' matching groups.
        KryptonHeaderGroup1.ValuesPrimary.Description = KryptonDataGridView1.Rows.Count.ToString & " Groups total"

    End Sub


    Private Sub TsExportToFile_Click(sender As Object, e As EventArgs) Handles TsExportToFile.Click
        ' An empty grid gives only a beep, with no save dialog.
        If KryptonDataGridView1.Rows.Count = 0 Then
            Beep()
            Exit Sub
        End If

        With SFD
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            If Not _ShowAllGroupStates Then
                .FileName = "Groups with Incomplete Members report Export.tab"
            Else
                .FileName = "Groups Members report Export.tab"
            End If
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Try
                    ExportViewToFile(.FileName)
                Catch ex As Exception
                    ' The full ex.ToString, including the stack trace, is shown to the user.
                    MsgBox("Error saving view. " & ex.ToString, MsgBoxStyle.Critical, "Error during save")
                End Try

            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes one header line, then one line per grid row, using only visible columns. Each field
    ''' is followed by a tab, and Nothing or DBNull cells become "N/A". For example, visible columns
    ''' Name and Count with a row of "G1" and DBNull give "G1&lt;tab&gt;N/A&lt;tab&gt;".
    ''' </summary>
    Private Sub ExportViewToFile(FileName As String)
        Dim sb As New StringBuilder
        Dim strHeader As String = String.Empty
        Dim ColumnsCount As Integer = KryptonDataGridView1.Columns.Count

        Dim ColumnsList As New List(Of Object)
        ' The col variable is loosely typed, so Visible, HeaderText and Name are late-bound.
        For Each col In KryptonDataGridView1.Columns
            If col.visible Then
                strHeader = strHeader & col.HeaderText.ToString & vbTab
                ColumnsList.Add(col)
            End If
        Next
        sb.AppendLine(strHeader)

        ' Rows are read from the grid, so the export follows its current filter and sort order.
        For Each row As DataGridViewRow In KryptonDataGridView1.Rows
            Dim strRow As String = String.Empty
            For Each column In ColumnsList
                If row.Cells.Item(column.name).value IsNot Nothing AndAlso Not TypeOf (row.Cells.Item(column.name).value) Is DBNull Then
                    strRow = strRow & row.Cells.Item(column.name).value.ToString & vbTab
                Else
                    strRow = strRow & "N/A" & vbTab
                End If
            Next
            sb.AppendLine(strRow)
        Next
        ' Replaces any existing file at that path.
        System.IO.File.WriteAllText(FileName, sb.ToString)
    End Sub

    Private Sub KryptonDataGridView1_RowContextMenuStripNeeded(sender As Object, e As DataGridViewRowContextMenuStripNeededEventArgs) Handles KryptonDataGridView1.RowContextMenuStripNeeded
        ' A menu appears only when the right-clicked row is already selected.
        If KryptonDataGridView1.Rows(e.RowIndex).Selected Then
            e.ContextMenuStrip = ContextMenuStrip1
        End If
    End Sub

    Private Sub ShowIncompleteMembersReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowIncompleteMembersReportToolStripMenuItem.Click
        If KryptonDataGridView1.SelectedRows IsNot Nothing Then
            If _ConnectionAgreement IsNot Nothing Then
                If DS IsNot Nothing Then
                    'Members report
                    Dim frm As New FrmGroupMembersReport
                    ' The first selected row supplies the group GUID and display name, looked up
                    ' by the grid column names.
                    frm.GroupBLGuid = KryptonDataGridView1.SelectedRows(0).Cells("SourceGUIDDataGridViewTextBoxColumn").Value.ToString
                    frm.GroupDisplyName = KryptonDataGridView1.SelectedRows(0).Cells("SourceDisplayNameDataGridViewTextBoxColumn").Value.ToString
                    frm.TSGroupMemberStatusBindingSource.DataSource = DS
                    frm.ConnectionAgreement = _ConnectionAgreement
                    ' This is the only difference from the all-members handler below, which passes
                    ' False.
                    frm.ShowOnlyFailedUsers = True
                    ' The dialog is modal and owned by this form.
                    frm.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip1.Opening
        If KryptonDataGridView1.SelectedRows IsNot Nothing Then
            ' The incomplete-members report is offered only when the selected row's
            ' HasIncompleteMembers cell is True.
            If KryptonDataGridView1.SelectedRows(0).Cells("HasIncompleteMembersDataGridViewCheckBoxColumn").Value = True Then
                ShowIncompleteMembersReportToolStripMenuItem.Enabled = True
            Else
                ShowIncompleteMembersReportToolStripMenuItem.Enabled = False
            End If

            If _ConnectionAgreement IsNot Nothing Then
                ' View Logs is enabled only when an agreement with a non-empty LogsDir is set.
                If _ConnectionAgreement.LogsDir <> String.Empty Then
                    ViewLogsToolStripMenuItem.Enabled = True
                Else
                    ViewLogsToolStripMenuItem.Enabled = False
                End If
            Else
                ViewLogsToolStripMenuItem.Enabled = False
            End If
        Else
            ' Stops the menu from opening.
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    Private Sub ViewLogsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewLogsToolStripMenuItem.Click
        If KryptonDataGridView1.SelectedRows IsNot Nothing Then
            If _ConnectionAgreement IsNot Nothing Then
                If _ConnectionAgreement.LogsDir <> String.Empty Then
                    Try
                        ' A missing log folder is created first, so that opening it does not fail.
                        If Not IO.Directory.Exists(_ConnectionAgreement.LogsDir) Then
                            IO.Directory.CreateDirectory(_ConnectionAgreement.LogsDir)
                        End If

                        System.Diagnostics.Process.Start(_ConnectionAgreement.LogsDir)
                    Catch ex As Exception
                        ' Only ex.Message is shown, and the form stays open.
                        MsgBox("Could not open agreement logs location. " & ex.Message)
                    End Try

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the same members report as the incomplete-members item, but with ShowOnlyFailedUsers
    ''' False so that every member is listed.
    ''' </summary>
    Private Sub ShowMembersReportAllMembersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowMembersReportAllMembersToolStripMenuItem.Click
        If KryptonDataGridView1.SelectedRows IsNot Nothing Then
            If _ConnectionAgreement IsNot Nothing Then
                If DS IsNot Nothing Then
                    'Members report
                    Dim frm As New FrmGroupMembersReport
                    frm.GroupBLGuid = KryptonDataGridView1.SelectedRows(0).Cells("SourceGUIDDataGridViewTextBoxColumn").Value.ToString
                    frm.GroupDisplyName = KryptonDataGridView1.SelectedRows(0).Cells("SourceDisplayNameDataGridViewTextBoxColumn").Value.ToString
                    frm.TSGroupMemberStatusBindingSource.DataSource = DS
                    frm.ConnectionAgreement = _ConnectionAgreement
                    frm.ShowOnlyFailedUsers = False
                    frm.ShowDialog(Me)
                End If
            End If
        End If
    End Sub
End Class
