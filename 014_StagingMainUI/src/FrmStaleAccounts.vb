' Lists synchronized directory objects from a bound dataset and filters them by Mode to either
' stale rows or non-stale (completed) rows. It can export the visible grid to a tab-separated file
' and, in stale mode, delete the selected objects from the target directory. The caller must set
' Mode, Ds and ConnectionAgreement before the form loads: Load reads Mode to pick the filter, and
' the export and purge handlers read ConnectionAgreement for file names and paths. A purge looks
' up each selected row's match in the target through a global catalog and removes it. It then
' drops the row from the first table of Ds, saves the dataset to users.data and shows a per-row
' results dialog.
Imports Ellerix.Migration

Public Class FrmStaleAccounts
    Public Enum ReportMode
        StaleObjects
        AllObjects
    End Enum
    ''' <summary>
    ''' One outcome record per processed row, collected during a purge and handed to the results
    ''' dialog; HasError is true for both not-found and failed rows.
    ''' </summary>
    Class PurgeResults
        Public SourceGuid As Guid
        Public TargetGUID As Guid
        Public DisplayName As String
        Public Status As String
        Public HasError As Boolean

        Sub New(SGUID As Guid, TGUID As Guid, Display As String, Stat As String, IsError As Boolean)
            Me.SourceGuid = SGUID
            Me.TargetGUID = TGUID
            Me.DisplayName = Display
            Me.Status = Stat
            Me.HasError = IsError
        End Sub
    End Class
    ''' <summary>
    ''' Defaults to StaleObjects, so a form shown without setting Mode filters to stale rows and
    ''' offers the purge button.
    ''' </summary>
    Private _Mode As ReportMode = ReportMode.StaleObjects
    Property Mode() As ReportMode
        Get
            Return _Mode
        End Get
        Set(ByVal value As ReportMode)
            _Mode = value
        End Set
    End Property

    Private _Ds As DS_SynchObjectDataBase = Nothing
    Property Ds() As DS_SynchObjectDataBase
        Get
            Return _Ds
        End Get
        Set(ByVal value As DS_SynchObjectDataBase)
            _Ds = value
        End Set
    End Property
    ''' <summary>
    ''' Typed as Object, so the CARename and CAguid reads in the export handler are resolved
    ''' late-bound at run time; the purge casts it to FrmMainUI.ConnectionAgreement to read
    ''' OptionsFilePath and FullPath.
    ''' </summary>
    Private _ConnectionAgreement As Object = Nothing
    Property ConnectionAgreement() As Object
        Get
            Return _ConnectionAgreement
        End Get
        Set(ByVal value As Object)
            _ConnectionAgreement = value
        End Set
    End Property
    Private Sub FrmStaleAccounts_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Stale mode shows the stale-count column and the purge button; the other mode hides both
        ' and keeps only rows whose IsStale is false.
        If _Mode = ReportMode.StaleObjects Then
            TsSynchDatabaseBindingSource.Filter = "IsStale = true"
            KryptonHeaderGroup1.ValuesPrimary.Heading = "Stale Object Report"
            KryptonHeaderGroup1.ValuesPrimary.Description = "(Shows objects that have dropped out of scope or were deleted from the source)"
            KryptonDataGridView1.Columns("StaleCountDataGridViewTextBoxColumn").Visible = True
            PurgeTargetSelectedStaleObjects.Visible = True
        Else
            KryptonHeaderGroup1.ValuesPrimary.Heading = "Completed Objects Report"
            KryptonHeaderGroup1.ValuesPrimary.Description = "(Shows objects that have completed)"
            KryptonDataGridView1.Columns("StaleCountDataGridViewTextBoxColumn").Visible = False
            TsSynchDatabaseBindingSource.Filter = "IsStale = false"
            PurgeTargetSelectedStaleObjects.Visible = False
        End If
        ' The count is read after the filter is set, so it counts only rows that pass it, e.g. 12
        ' stale rows out of 40 gives "12 objects total". Nothing here updates it after a purge.
        KryptonHeaderGroup1.ValuesSecondary.Heading = KryptonDataGridView1.Rows.Count.ToString & " objects total"

        ' Full-row selection makes SelectedRows hold whole rows, which the selection handler and
        ' the purge loop both depend on.
        KryptonDataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
    End Sub

    Private Sub KryptonDataGridView1_SelectionChanged(sender As Object, e As EventArgs) Handles KryptonDataGridView1.SelectionChanged
        KryptonHeaderGroup1.ValuesSecondary.Description = String.Concat(KryptonDataGridView1.SelectedRows.Count.ToString & " selected")
        ' The purge button is enabled only in stale mode with at least one row selected; in
        ' completed mode it stays hidden, so its enabled state is left alone.
        If _Mode = ReportMode.StaleObjects Then
            If KryptonDataGridView1.SelectedRows.Count = 0 Then
                PurgeTargetSelectedStaleObjects.Enabled = False
            Else

                PurgeTargetSelectedStaleObjects.Enabled = True

            End If

        End If
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ' An empty grid beeps and returns before the save dialog opens.
        If KryptonDataGridView1.Rows.Count = 0 Then Beep() : Return
        With SFD
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            ' The file name base is the rename when it is non-empty, else the guid; e.g. base
            ' "CA1" in stale mode gives "CA1_Stale_Objects_Report.tab".
            If _ConnectionAgreement.CARename <> "" Then
                .FileName = _ConnectionAgreement.CARename
            Else
                .FileName = _ConnectionAgreement.CAguid
            End If
            If _Mode = ReportMode.StaleObjects Then
                .FileName = .FileName & "_Stale_Objects_Report.tab"
            Else
                .FileName = .FileName & "_Completed_Objects_Report.tab"
            End If

            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                'export view to file
                Try
                    ExportViewToFile(.FileName)
                Catch ex As Exception
                    MsgBox("Error saving view. " & ex.ToString, MsgBoxStyle.Critical, "Error during save")
                End Try


            End If
        End With

    End Sub
    ''' <summary>
    ''' Writes a header line, then one line per grid row, using only the visible columns in
    ''' column-collection order. Each field is followed by a tab, so every line ends with a trailing
    ''' tab. Null and DBNull cells both become "N/A", and an existing file is overwritten.
    ''' </summary>
    Private Sub ExportViewToFile(FileName As String)
        Dim Text As New System.Text.StringBuilder
        Dim str As String = String.Empty
        Dim ColCount As Integer = KryptonDataGridView1.Columns.Count
        Dim arr As New List(Of Object)
        ' arr holds the visible columns so that data lines use the same columns as the header;
        ' cells are then looked up by column name.
        For Each column In KryptonDataGridView1.Columns
            If column.visible Then
                str = String.Concat(str, column.HeaderText.ToString, vbTab)
                arr.Add(column)
            End If
        Next
        Text.AppendLine(str)
        For Each row As DataGridViewRow In KryptonDataGridView1.Rows
            str = String.Empty
            For Each c In arr
                If Not row.Cells.Item(c.name).value Is Nothing Then
                    If Not TypeOf row.Cells.Item(c.name).value Is DBNull Then
                        str = String.Concat(str, row.Cells.Item(c.name).value.ToString, vbTab)
                    Else
                        str = String.Concat(str, "N/A", vbTab)
                    End If
                Else
                    str = String.Concat(str, "N/A", vbTab)
                End If
            Next
            Text.AppendLine(str)
        Next
        System.IO.File.WriteAllText(FileName, Text.ToString)
    End Sub

    Private Sub PurgeTargetSelectedStaleObjects_Click(sender As Object, e As EventArgs) Handles PurgeTargetSelectedStaleObjects.Click
        ' These guards repeat the button's visibility and enabled rules inside the handler itself.
        If _Mode <> ReportMode.StaleObjects Then Beep() : Return
        If KryptonDataGridView1.SelectedRows.Count = 0 Then Beep() : Return
        Dim results As New List(Of PurgeResults)
        Dim result As MsgBoxResult = MsgBox("Are you sure you want to permanently delete the " & _
            KryptonDataGridView1.SelectedRows.Count.ToString & " selected objects from the target directory? Warning, this cannot be undone", MsgBoxStyle.YesNo, "Confirm object purge")

        ' With a YesNo box only Yes gets past this test.
        If result <> MsgBoxResult.No Then
            ' The previous cursor is restored in Finally, so an error does not leave the wait
            ' cursor showing.
            Dim current As Cursor = Cursor.Current
            Try
                Me.Cursor = Cursors.WaitCursor  'show wait cursor
                Me.Refresh()

                ' Options are deserialized from file on every purge; target credentials and the
                ' link attribute come from them.
                Dim op As Staging.options = Staging.options.DeSerializeFromFile(CType(Me._ConnectionAgreement, FrmMainUI.ConnectionAgreement).OptionsFilePath)
                Dim GroupTargetBase As String = String.Empty
                Dim removedAny As Boolean = False
                ' One global catalog entry serves the whole loop and is disposed afterwards;
                ' GroupTargetBase is passed in empty. If this call throws, the outer handler
                ' reports it and no row is processed.
                Using GC As DirectoryServices.DirectoryEntry = Staging.LDAP.GetFirstGCInDomain(op.TargetCreds.ServerName, op.TargetCreds.NetworkCreds, True, op.TargetCreds.LdapPort, DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.ServerBind, GroupTargetBase)
                    ' The per-row Try means a failing row is recorded as Failed and the loop moves
                    ' on; that row stays in the dataset.
                    For Each row As DataGridViewRow In KryptonDataGridView1.SelectedRows
                        Try
                            ' Column index 0 is the source GUID by its place in the column
                            ' collection. User reordering changes only the display order, not this
                            ' index. The link attribute is CustomLinkAttribute for Custom,
                            ' otherwise the enum member's name.
                            Using targetObject As DirectoryServices.DirectoryEntry = Staging.Logic.FindMatchBasedOnGUID(GC, row.Cells(0).Value.ToString, IIf(op.LinkAttribute = Staging.iBase.LinkAttrib.Custom, op.CustomLinkAttribute, [Enum].GetName(GetType(Staging.iBase.LinkAttrib), op.LinkAttribute)), op.TargetCreds)

                                If Not targetObject Is Nothing Then
                                    'we have found the account in the target, let's delete it
                                    Using parent As DirectoryServices.DirectoryEntry = targetObject.Parent
                                        ' The delete reaches the directory only when the parent
                                        ' commits after removing the child.
                                        parent.Children.Remove(targetObject)
                                        parent.CommitChanges()
                                    End Using

                                    ' Cells 1 and 2 are read by index as the target GUID and
                                    ' display name.
                                    results.Add(New PurgeResults(row.Cells(0).Value, row.Cells(1).Value, row.Cells(2).Value, "Completed", False))
                                    _ds.Tables.Item(0).Rows.Remove(CType(row.DataBoundItem, DataRowView).Row)
                                    removedAny = True
                                Else
                                    ' A row with no match in the target is still removed from the
                                    ' dataset, treated as gone, but flagged with HasError.
                                    results.Add(New PurgeResults(row.Cells(0).Value, row.Cells(1).Value, row.Cells(2).Value, "Completed with warnings - Could not be found in target forest.", True))
                                    _ds.Tables.Item(0).Rows.Remove(CType(row.DataBoundItem, DataRowView).Row)
                                    removedAny = True
                                End If
                            End Using
                        Catch ex As Exception
                            results.Add(New PurgeResults(row.Cells(0).Value, row.Cells(1).Value, row.Cells(2).Value, "Failed - " & ex.ToString, True))
                        End Try
                    Next
                End Using
                'We finished 
                'Accept changes in the db
                If removedAny OrElse _ds.HasChanges Then
                    ' AcceptChanges makes the removals final before the dataset is written with
                    ' its schema to users.data under the agreement's folder; the save runs only
                    ' when rows were removed or changes are pending.
                    _ds.AcceptChanges()
                    _ds.WriteXml(CType(Me._ConnectionAgreement, FrmMainUI.ConnectionAgreement).FullPath & "\users.data", XmlWriteMode.WriteSchema)


                End If

                ' The dialog appears only when at least one row was processed; the list is handed
                ' over by assigning the dialog's field.
                If results.count <> 0 Then
                    'show results
                    Using dlg As New FrmPurgeResults
                        dlg._results = results

                        dlg.ShowDialog(Me)
                    End Using
                End If
                KryptonDataGridView1.Refresh()
            Catch ex As Exception
                ' General errors show only the message text, while per-row failures keep the full
                ' exception text.
                MsgBox("A general error occurred trying to process the source deleted items. The error was: " & ex.Message.ToString, MsgBoxStyle.Critical, "Error")
            Finally
                Me.Cursor = current
            End Try

        End If
    End Sub
End Class
