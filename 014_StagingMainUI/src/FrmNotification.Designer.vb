<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmNotification
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ChkSendNotifications = New System.Windows.Forms.CheckBox()
        Me.ChkSendLog = New System.Windows.Forms.CheckBox()
        Me.LblEmailList = New System.Windows.Forms.Label()
        Me.TxtEmailList = New System.Windows.Forms.TextBox()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ChkSendNotifications
        '
        Me.ChkSendNotifications.Location = New System.Drawing.Point(12, 12)
        Me.ChkSendNotifications.Name = "ChkSendNotifications"
        Me.ChkSendNotifications.Size = New System.Drawing.Size(400, 20)
        Me.ChkSendNotifications.Text = "Send an e-mail notification when a connection agreement completes"
        '
        'ChkSendLog
        '
        Me.ChkSendLog.Location = New System.Drawing.Point(12, 36)
        Me.ChkSendLog.Name = "ChkSendLog"
        Me.ChkSendLog.Size = New System.Drawing.Size(400, 20)
        Me.ChkSendLog.Text = "Attach the agreement log to the notification"
        '
        'LblEmailList
        '
        Me.LblEmailList.Location = New System.Drawing.Point(12, 64)
        Me.LblEmailList.Name = "LblEmailList"
        Me.LblEmailList.Size = New System.Drawing.Size(400, 16)
        Me.LblEmailList.Text = "Send to (one e-mail address per line):"
        '
        'TxtEmailList
        '
        Me.TxtEmailList.AcceptsReturn = True
        Me.TxtEmailList.Location = New System.Drawing.Point(12, 84)
        Me.TxtEmailList.Multiline = True
        Me.TxtEmailList.Name = "TxtEmailList"
        Me.TxtEmailList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtEmailList.Size = New System.Drawing.Size(400, 120)
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(256, 214)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 25)
        Me.BtnOK.Text = "&OK"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(337, 214)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 25)
        Me.BtnCancel.Text = "&Cancel"
        '
        'FrmNotification
        '
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(424, 251)
        Me.Controls.Add(Me.ChkSendNotifications)
        Me.Controls.Add(Me.ChkSendLog)
        Me.Controls.Add(Me.LblEmailList)
        Me.Controls.Add(Me.TxtEmailList)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.BtnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmNotification"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Notification Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ChkSendNotifications As System.Windows.Forms.CheckBox
    Friend WithEvents ChkSendLog As System.Windows.Forms.CheckBox
    Friend WithEvents LblEmailList As System.Windows.Forms.Label
    Friend WithEvents TxtEmailList As System.Windows.Forms.TextBox
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
End Class
