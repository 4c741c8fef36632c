' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonInputBox: a small dialog that asks for
' one line of text; an empty string when it is cancelled.
Namespace ComponentFactory.Krypton.Toolkit

    Public NotInheritable Class KryptonInputBox
        Private Sub New()
        End Sub

        Public Shared Function Show(ByVal owner As IWin32Window, ByVal prompt As String, ByVal caption As String) As String
            Using dialog As New Form With {.Text = caption, .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False,
                                           .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(360, 110), .ShowInTaskbar = False}
                Dim label As New Label With {.Text = prompt, .Location = New Point(10, 10), .Size = New Size(340, 30)}
                Dim input As New TextBox With {.Location = New Point(10, 45), .Width = 340}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(194, 78)}
                Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(275, 78)}
                dialog.Controls.AddRange(New Control() {label, input, ok, cancel})
                dialog.AcceptButton = ok
                dialog.CancelButton = cancel
                If dialog.ShowDialog(owner) = DialogResult.OK Then Return input.Text
                Return ""
            End Using
        End Function
    End Class

End Namespace
