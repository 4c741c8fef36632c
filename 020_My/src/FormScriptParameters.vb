' Lists the script parameters from Logic.ScriptParameters in a list view and lets the user copy
' one parameter's formatted id to the clipboard. A right mouse press first selects the item under
' the pointer, so the copy menu command, which needs exactly one selected item, acts on that item.
Imports Ellerix.Migration.Staging

Public Class FormScriptParameters

    Dim oParameterCollection As ParametersCollection

    Private Sub FormScriptParameters_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' This initial item is discarded: each loop pass replaces it with the item that
            ' Items.Add returns.
            Dim item As New Infragistics.Win.UltraWinListView.UltraListViewItem()

            oParameterCollection = Logic.ScriptParameters

            For Each Parameter As ScriptParameter In oParameterCollection

                ' Each item is keyed by the parameter's Id but displays its FormattedId, which is
                ' what the copy command later reads.
                item = lstvScriptParameters.Items.Add(Parameter.Id, Parameter.FormattedId)
                ' Relies on the list view defining a subitem column keyed "Description".
                item.SubItems.Item("Description").Value = Parameter.Description

            Next

        Catch ex As Exception

            ' Shows the full exception text, including the stack trace, and then closes the form
            ' instead of showing a partial list.
            MsgBox("Could not load the list of Script Parameters. The error was: " & ex.ToString)
            Me.Close()
        End Try
    
    End Sub

    Private Sub butAddParameters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAddParameters.Click

        Me.Close()

    End Sub

    Private Sub CopyParameterToClipboardToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyParameterToClipboardToolStripMenuItem.Click


        ' Zero or several selected items give a beep and copy nothing.
        If lstvScriptParameters.SelectedItems.Count <> 1 Then

            Beep()
            Exit Sub
        End If

        ' Copies the item's displayed text, so the clipboard gets the FormattedId rather than the
        ' Id key.
        My.Computer.Clipboard.SetText(lstvScriptParameters.SelectedItems(0).Text)

    End Sub

    Private Sub lstvScriptParameters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstvScriptParameters.Click

    End Sub

    Private Sub lstvScriptParameters_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lstvScriptParameters.MouseClick

    End Sub

    Private Sub CopyParameterToClipboardToolStripMenuItem_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles CopyParameterToClipboardToolStripMenuItem.MouseDown

    End Sub

    Private Sub lstvScriptParameters_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lstvScriptParameters.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Right Then

            ' A right press on empty space leaves the current selection untouched.
            If Not lstvScriptParameters.ItemFromPoint(e.Location) Is Nothing Then

                ' Replacing the selection makes the item under the pointer the single selected
                ' item, which the copy command requires.
                lstvScriptParameters.SelectedItems.Clear()
                lstvScriptParameters.SelectedItems.Add(lstvScriptParameters.ItemFromPoint(e.Location))

            End If

        End If

    End Sub
End Class
