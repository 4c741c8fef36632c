' Stand-in for ComponentFactory.Krypton.Toolkit.KryptonDataGridView, on the Windows Forms grid.
Namespace ComponentFactory.Krypton.Toolkit

    Public Class KryptonDataGridView
        Inherits DataGridView

        Public Property PaletteMode As PaletteMode

        ' Mono's grid never raises RowContextMenuStripNeeded. A right-click over a row (which Mono's
        ' grid selects on the press) raises it here and shows the menu it hands out, as the Windows
        ' grid does.
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim Hit As HitTestInfo = HitTest(e.X, e.Y)
            If e.Button <> MouseButtons.Right OrElse Hit.RowIndex < 0 Then Exit Sub
            Dim Needed As New DataGridViewRowContextMenuStripNeededEventArgs(Hit.RowIndex)
            OnRowContextMenuStripNeeded(Needed)
            If Needed.ContextMenuStrip IsNot Nothing Then Needed.ContextMenuStrip.Show(Me, e.Location)
        End Sub
    End Class

End Namespace
