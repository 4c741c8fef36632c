' A Windows Forms grid shows agreement rows through TblAgreementsBindingSource. Users can narrow
' the rows with preset filter expressions, open a row's logs folder from a right-click menu, or
' export the visible grid to a tab-separated file. Every filter handler sets the binding source's
' Filter and then calls DoCounts, which refreshes the row-count label and the status text naming
' the active filter. The form's Load also calls DoCounts so both labels start filled. Export
' passes through the save dialog before ExportViewToFile writes the file.
Imports System.IO
Imports System.Text

Public Class FrmGridviewInventory


    ''' <summary>
    ''' Catch right-click on rows and display context menu
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub KryptonDataGridView1_RowContextMenuStripNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowContextMenuStripNeededEventArgs) Handles KryptonDataGridView1.RowContextMenuStripNeeded
        'Ensure the row is selected
        If KryptonDataGridView1.Rows(e.RowIndex).Selected Then
            ' Only an already selected row gets the menu, so right-clicking an unselected row
            ' shows nothing and ViewLogs always finds at least one selected row to read.
            e.ContextMenuStrip = ContextMenuStrip1
        End If
    End Sub

    Private Sub ViewLogsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewLogsToolStripMenuItem.Click
        If KryptonDataGridView1.SelectedRows Is Nothing Then Exit Sub
        ' Nothing and DBNull are ruled out before the string comparison below, because comparing a
        ' DBNull cell value with a string would throw.
        If KryptonDataGridView1.SelectedRows(0).Cells("LogsPathDataGridViewTextBoxColumn").Value IsNot Nothing AndAlso Not IsDBNull(KryptonDataGridView1.SelectedRows(0).Cells("LogsPathDataGridViewTextBoxColumn").Value) Then
            If KryptonDataGridView1.SelectedRows(0).Cells("LogsPathDataGridViewTextBoxColumn").Value <> String.Empty Then
                'Open logs directory
                Try
                    ' A missing logs folder is created first so the shell opens an existing
                    ' directory. Any failure in creating or opening it is shown in a message box
                    ' instead of propagating.
                    If Not Directory.Exists(KryptonDataGridView1.SelectedRows(0).Cells("LogsPathDataGridViewTextBoxColumn").Value) Then
                        'Create the subfolder
                        Directory.CreateDirectory(CType(KryptonDataGridView1.SelectedRows(0).Cells("LogsPathDataGridViewTextBoxColumn").Value, String))
                    End If
                    System.Diagnostics.Process.Start(KryptonDataGridView1.SelectedRows(0).Cells("LogsPathDataGridViewTextBoxColumn").Value)
                Catch ex As Exception
                    MsgBox("Could not open agreement logs location. " & ex.Message)
                End Try
            End If
        End If
    End Sub

    Private Sub FilterAllAgreementsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterAllAgreementsToolStripMenuItem.Click
        'Show all agreements
        TblAgreementsBindingSource.Filter = String.Empty
        ' DoCounts runs after every filter change so the count and filter labels match what the
        ' grid now shows.
        DoCounts()
    End Sub

    Private Sub OnlyAgreementsThatHaveBeenRunOnceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnlyAgreementsThatHaveBeenRunOnceToolStripMenuItem.Click
        Try
            ' If assigning the expression throws, for example because the data source cannot
            ' filter or lacks the column, the catch clears the filter and all rows show again.
            TblAgreementsBindingSource.Filter = "HasRun = true"
        Catch ex As Exception
            TblAgreementsBindingSource.Filter = String.Empty
        End Try
        DoCounts()
    End Sub

    Private Sub OnlyAgreementsThatHaveNotBeenRunOnceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnlyAgreementsThatHaveNotBeenRunOnceToolStripMenuItem.Click
        Try
            TblAgreementsBindingSource.Filter = "HasRun = false"
        Catch ex As Exception
            TblAgreementsBindingSource.Filter = String.Empty
        End Try
        DoCounts()
    End Sub

    
    Private Sub OnlyGroupAgreementsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnlyGroupAgreementsToolStripMenuItem.Click
        Try
            TblAgreementsBindingSource.Filter = "AgreementType = 'MailEnabledGroup'"
        Catch ex As Exception
            TblAgreementsBindingSource.Filter = String.Empty
        End Try
        DoCounts()
    End Sub

    Private Sub OnlyContactAgreementsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnlyContactAgreementsToolStripMenuItem.Click
        Try
            TblAgreementsBindingSource.Filter = "AgreementType = 'MailEnabledContact'"
        Catch ex As Exception
            TblAgreementsBindingSource.Filter = String.Empty
        End Try
        DoCounts()
    End Sub

    Private Sub OnlyMailenabledAgreementsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnlyMailenabledAgreementsToolStripMenuItem.Click
        Try
            TblAgreementsBindingSource.Filter = "AgreementType = 'MailEnabledUser'"
        Catch ex As Exception
            TblAgreementsBindingSource.Filter = String.Empty
        End Try
        DoCounts()
    End Sub

    Private Sub OnlyMailboxenabledAgreementsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnlyMailboxenabledAgreementsToolStripMenuItem.Click
        Try
            TblAgreementsBindingSource.Filter = "AgreementType = 'MailboxEnabledUser'"
        Catch ex As Exception
            TblAgreementsBindingSource.Filter = String.Empty
        End Try
        DoCounts()
    End Sub

    Private Sub ShowOnlyAgreementsWithFailedObjectsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowOnlyAgreementsWithFailedObjectsToolStripMenuItem.Click
        Try
            ' Both the failed and non-failed filters also require HasRun = true, so agreements
            ' that have never run appear in neither view.
            TblAgreementsBindingSource.Filter = "TotalFailed <> 0 and HasRun = true"
        Catch ex As Exception
            TblAgreementsBindingSource.Filter = String.Empty
        End Try
        DoCounts()
    End Sub

    Private Sub ShowOnlyAgreementsWithNonfailedObjectsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowOnlyAgreementsWithNonfailedObjectsToolStripMenuItem.Click
        Try
            TblAgreementsBindingSource.Filter = "TotalFailed = 0 and HasRun = true"
        Catch ex As Exception
            TblAgreementsBindingSource.Filter = String.Empty
        End Try
        DoCounts()
    End Sub

    Private Sub FrmGridviewInventory_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        DoCounts()
    End Sub

    Private Sub DoCounts()
        Try
            ' The grid's row count reflects the filtered view, e.g. a filter leaving 12 rows shows
            ' "12 Agreements".
            ToolStripLabel1.Text = KryptonDataGridView1.Rows.Count.ToString & " Agreements"
        Catch ex As Exception
            ToolStripLabel1.Text = ""
        End Try
        ' An empty filter string is reported as "None" rather than an empty "Filter: " label.
        If TblAgreementsBindingSource.Filter <> String.Empty Then
            ToolStripStatusLabel1.Text = "Filter: " & TblAgreementsBindingSource.Filter
        Else
            ToolStripStatusLabel1.Text = "Filter: None"
        End If
    End Sub

    Private Sub ToolStripButton_ExporttoFIle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton_ExporttoFIle.Click
        ' An empty grid only beeps and never opens the dialog, so no empty export is written.
        If KryptonDataGridView1.Rows.Count = 0 Then Beep() : Exit Sub
        'Open the Save file dialog to get a filename
        With SFD
            'Set the default directory as my documents
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            ' The suggested name uses a .tab extension because the export separates fields with
            ' tabs.
            .FileName = "Agreement report Export.tab"
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Try
                    ' Save
                    ExportViewToFile(.FileName)
                Catch ex As Exception
                    ' ex.ToString includes the exception type and stack trace, not just the
                    ' message.
                    MsgBox("Error saving view. " & ex.ToString, MsgBoxStyle.Critical, "Error during save")
                End Try

            End If
        End With
    End Sub
    ''' <summary>
    ''' Writes a header line of visible column titles, then one line per grid row, with every field
    ''' followed by a tab. Each line therefore ends in a trailing tab.
    ''' </summary>
    Private Sub ExportViewToFile(ByVal FileName As String)
        Dim CSV As New StringBuilder
        Dim line As String = String.Empty

        Dim cc As Integer = KryptonDataGridView1.Columns.Count
        Dim colToCopy As New List(Of Object)

        ' Columns are late-bound Objects here, so .visible, .HeaderText and .name resolve at run
        ' time. Only visible columns are kept, and colToCopy preserves their order so data fields
        ' line up under the headers. For example, visible Name and Type give the header
        ' "Name<tab>Type<tab>".
        For Each col As Object In KryptonDataGridView1.Columns
            If CBool(col.visible) = True Then
                line = line & col.HeaderText.ToString & ControlChars.Tab
                colToCopy.Add(col)
            End If
        Next

        CSV.AppendLine(line)

        For Each row As DataGridViewRow In KryptonDataGridView1.Rows
            Dim data As String = String.Empty
            For Each col As Object In colToCopy
                ' Nothing and DBNull cells both become "N/A" so every row keeps one field per
                ' header.
                If row.Cells(col.name).value IsNot Nothing Then
                    If Not TypeOf row.Cells(col.name).value Is System.DBNull Then
                        data = data & (row.Cells(col.name).value.ToString & ControlChars.Tab)
                    Else
                        data = data & ("N/A" & ControlChars.Tab)
                    End If
                Else
                    data = data & ("N/A" & ControlChars.Tab)
                End If
            Next
            CSV.AppendLine(data)
        Next

        ' WriteAllText replaces any existing file at that path, and by default it writes UTF-8
        ' without a byte-order mark.
        File.WriteAllText(FileName, CSV.ToString)
    End Sub

End Class
