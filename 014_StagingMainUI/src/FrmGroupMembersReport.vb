' Shows a status report for one group's members by filtering a bound grid on the group GUID, and
' optionally only on members whose status is 'Failed'. The caller sets GroupBLGuid,
' GroupDisplyName, ShowOnlyFailedUsers and ConnectionAgreement before the form loads, because Load
' reads them once to build the filter and headings. The export button writes the rows and visible
' columns shown in the grid to a tab-separated file. The context menu opens the agreement's log
' folder when the agreement has a non-empty LogsDir.
Imports System.Text
Imports System.IO
Public Class FrmGroupMembersReport

    Private _ShowOnlyFailedUsers As Boolean = False
    ''' <summary>
    ''' Declared without a type, so it holds an Object and its LogsDir member is resolved by late
    ''' binding at run time.
    ''' </summary>
    Private _ConnectionAgreement = Nothing
    Private _GroupBLGuid As String = String.Empty
    Private _GroupDisplyName As String = String.Empty

    Property GroupDisplyName() As String
        Get
            Return _GroupDisplyName
        End Get
        Set(ByVal Value As String)
            _GroupDisplyName = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be non-empty when the form loads, or Load closes the form.
    ''' </summary>
    Property GroupBLGuid() As String
        Get
            Return _GroupBLGuid
        End Get
        Set(ByVal Value As String)
            _GroupBLGuid = Value
        End Set
    End Property

    ''' <summary>
    ''' This field keeps the relevant ConnectionAgreement
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property ConnectionAgreement() As Object
        Get
            Return _ConnectionAgreement
        End Get
        Set(ByVal value As Object)
            _ConnectionAgreement = value
        End Set
    End Property

    ''' <summary>
    ''' Change the displayed data a bit
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Property ShowOnlyFailedUsers() As Boolean
        Get
            Return _ShowOnlyFailedUsers
        End Get
        Set(ByVal Value As Boolean)
            _ShowOnlyFailedUsers = Value
        End Set
    End Property

    ''' <summary>
    ''' This filters the data for the group and sets the headings
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmGroupMembersReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Without a group GUID no filter can be built, so the form closes during its own Load.
        If _GroupBLGuid = String.Empty Then
            Me.Close()
            Exit Sub
        End If

        If _ShowOnlyFailedUsers = False Then
            ' Single quotes are doubled to escape them inside the filter's string literal. For
            ' example, a GUID of a'b becomes 'a''b'.
            Me.TSGroupMemberStatusBindingSource.Filter = "GroupGUIDBL = '" & _GroupBLGuid.Replace("'", "''") & "'"
            Me.KryptonHeaderGroup1.ValuesPrimary.Heading = _GroupDisplyName & " - All Members Status Report"
            Me.MemberStatusDataGridViewTextBoxColumn.Visible = True
            Me.KryptonHeaderGroup1.ValuesSecondary.Heading = "Displays all members of " & _GroupDisplyName

        Else
            Me.TSGroupMemberStatusBindingSource.Filter = "GroupGUIDBL = '" & _GroupBLGuid.Replace("'", "''") & "' and MemberStatus='Failed'"
            Me.KryptonHeaderGroup1.ValuesPrimary.Heading = _GroupDisplyName & " - Only Incomplete Members Status Report"
            ' Every row shown here has the status 'Failed', so the column is hidden. Because the
            ' export writes only visible columns, the column is also left out of the file.
            Me.MemberStatusDataGridViewTextBoxColumn.Visible = False

            Me.KryptonHeaderGroup1.ValuesSecondary.Heading = "Displays all incomplete members of " & _GroupDisplyName

        End If

        ' Runs after the filter is set, so the count is the number of filtered rows.
        Me.KryptonHeaderGroup1.ValuesPrimary.Description = Me.KryptonDataGridView1.Rows.Count.ToString & " members total"

    End Sub


    Private Sub TsExportToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsExportToFile.Click

        ' With nothing to export, the user hears a beep and no save dialog opens.
        If Me.KryptonDataGridView1.Rows.Count = 0 Then
            Beep()
            Exit Sub
        End If

        With Me.SFD
            .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            If _ShowOnlyFailedUsers = False Then
                .FileName = _GroupDisplyName & " All Members status.tab"
            Else
                .FileName = _GroupDisplyName & " Only incomplete Members status.tab"
            End If

            If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Try

                    ExportViewToFile(.FileName)

                Catch ex As Exception
                    ' ex.ToString includes the stack trace along with the message.
                    MsgBox("Error saving view. " & ex.ToString, MsgBoxStyle.Critical, "Error during save")
                End Try

            End If
        End With
    End Sub

    ''' <summary>
    ''' Each line ends with a trailing tab. For example, a row with "bob" and a DBNull status
    ''' becomes "bob", tab, "N/A", tab.
    ''' </summary>
    Private Sub ExportViewToFile(ByVal FileName As String)
        Dim StringBuilder As StringBuilder = New StringBuilder()

        Dim headerText As String = String.Empty
        Dim columnCount = Me.KryptonDataGridView1.Columns.Count
        ' Records the visible columns in grid order, so each row's cells line up with the header
        ' line.
        Dim VisibleColumns As List(Of Object) = New List(Of Object)

        'Adding the Headers
        For Each gridColumn In Me.KryptonDataGridView1.Columns
            If gridColumn.visible Then
                headerText = headerText & gridColumn.HeaderText.ToString & ControlChars.Tab
                VisibleColumns.Add(gridColumn)
            End If
        Next

        StringBuilder.AppendLine(headerText)

        'Get the displayed rows

        For Each DG_row As DataGridViewRow In Me.KryptonDataGridView1.Rows

            Dim DataTabed As String = String.Empty

            For Each visible_column In VisibleColumns

                ' Cells are looked up by column name. A cell holding Nothing or DBNull is written
                ' as N/A.
                If (DG_row.Cells.Item(visible_column.name).value Is Nothing) = False Then

                    If (TypeOf (DG_row.Cells.Item(visible_column.name).value) Is DBNull) = False Then
                        DataTabed = DataTabed & DG_row.Cells.Item(visible_column.name).value.ToString & ControlChars.Tab
                    Else
                        DataTabed = DataTabed & "N/A" & ControlChars.Tab
                    End If
                Else
                    DataTabed = DataTabed & "N/A" & ControlChars.Tab
                End If
            Next
            StringBuilder.AppendLine(DataTabed)
        Next
        ' Overwrites any existing file. An exception raised here is caught by the caller and
        ' reported in a message box.
        File.WriteAllText(FileName, StringBuilder.ToString())
    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        'If the CA Isn't defined then logs cannot be shown
        If _ConnectionAgreement IsNot Nothing Then
            ' Late-bound access, so the assigned object must expose LogsDir.
            If _ConnectionAgreement.LogsDir <> String.Empty Then
                Me.ViewLogsToolStripMenuItem.Enabled = True
            Else
                Me.ViewLogsToolStripMenuItem.Enabled = False
            End If
        Else
            Me.ViewLogsToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub ViewLogsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewLogsToolStripMenuItem.Click

        If Me.KryptonDataGridView1.SelectedRows Is Nothing Then Exit Sub

        If _ConnectionAgreement Is Nothing = False Then

            If _ConnectionAgreement.LogsDir <> String.Empty Then
                'Open the folder with the logs
                Try
                    ' Creates the folder if it is missing, so the shell receives a folder that
                    ' exists.
                    If Directory.Exists(_ConnectionAgreement.LogsDir) = False Then

                        Directory.CreateDirectory(_ConnectionAgreement.LogsDir)

                    End If

                    ' Passing a folder path makes the shell open that folder.
                    Process.Start(_ConnectionAgreement.LogsDir)

                Catch ex As Exception
                    MsgBox("Could not open agreement logs location. " & ex.Message)
                End Try

            End If
        End If

    End Sub

End Class
