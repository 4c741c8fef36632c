''' <summary>
''' Edits the schema properties of one agreement (its props.dat). Only properties shown in the UI
''' are listed. OK writes the grid back into Props and sets DataChanged when anything differs;
''' the caller saves the file.
''' </summary>
Public Class FrmSchemaProps

    Public Property Props As PropsCollection = Nothing
    Public Property DataChanged As Boolean = False

    Private Sub FrmSchemaProps_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Props Is Nothing Then Return
        For Each Prop As Synch_Property In Props
            If Prop.ShowInUI Then
                Dim Index As Integer = GridProps.Rows.Add(Prop.SourceProp, Prop.TargetProp, Prop.IsEnabled, Prop.ClearPropOnTargetIfNullOrMissing, Prop.RenameWithPrefix, Prop.Prefix, Prop.RenameWithSuffix, Prop.Suffix)
                GridProps.Rows(Index).Tag = Prop
            End If
        Next
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        GridProps.EndEdit()
        For Each Row As DataGridViewRow In GridProps.Rows
            Dim Prop As Synch_Property = DirectCast(Row.Tag, Synch_Property)
            Dim IsEnabled As Boolean = CBool(Row.Cells("IsEnabledColumn").Value)
            Dim ClearProp As Boolean = CBool(Row.Cells("ClearPropColumn").Value)
            Dim RenameWithPrefix As Boolean = CBool(Row.Cells("RenameWithPrefixColumn").Value)
            Dim Prefix As String = CStr(Row.Cells("PrefixColumn").Value)
            Dim RenameWithSuffix As Boolean = CBool(Row.Cells("RenameWithSuffixColumn").Value)
            Dim Suffix As String = CStr(Row.Cells("SuffixColumn").Value)
            If Prop.IsEnabled <> IsEnabled OrElse Prop.ClearPropOnTargetIfNullOrMissing <> ClearProp OrElse Prop.RenameWithPrefix <> RenameWithPrefix OrElse Prop.Prefix <> Prefix OrElse Prop.RenameWithSuffix <> RenameWithSuffix OrElse Prop.Suffix <> Suffix Then
                Prop.IsEnabled = IsEnabled
                Prop.ClearPropOnTargetIfNullOrMissing = ClearProp
                Prop.RenameWithPrefix = RenameWithPrefix
                Prop.Prefix = Prefix
                Prop.RenameWithSuffix = RenameWithSuffix
                Prop.Suffix = Suffix
                DataChanged = True
            End If
        Next
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
