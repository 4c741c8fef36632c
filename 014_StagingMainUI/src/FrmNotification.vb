''' <summary>
''' The notification settings the engine reads after each run (SendNotifications,
''' SendNotificationsWithLOG and NotificationEmailList in the application's settings store). OK
''' saves them.
''' </summary>
Public Class FrmNotification

    Private Sub FrmNotification_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ChkSendNotifications.Checked = CBool(Common.ObtainAppSetting("SendNotifications", Common.AppSettingType.LOGICALTYPE))
        ChkSendLog.Checked = CBool(Common.ObtainAppSetting("SendNotificationsWithLOG", Common.AppSettingType.LOGICALTYPE))
        TxtEmailList.Lines = CType(Common.ObtainAppSetting("NotificationEmailList", Common.AppSettingType.STRINGARRAYTYPE), String())
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Dim Addresses() As String = TxtEmailList.Lines.Select(Function(l) l.Trim).Where(Function(l) l <> String.Empty).ToArray
        Try
            Common.PersistAppSetting("SendNotifications", ChkSendNotifications.Checked)
            Common.PersistAppSetting("SendNotificationsWithLOG", ChkSendLog.Checked)
            Common.PersistAppSetting("NotificationEmailList", Addresses)
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            MsgBox("Error saving the notification settings. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub
End Class
