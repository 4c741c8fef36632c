Option Explicit On
Option Strict On


Imports PureComponents.EntrySet.Controls
Imports ЛИСЭНСЬ.Components
Imports PureComponents.EntrySet

Namespace Ellerix.Licensing.MMMLicenseWizard

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Dim fromCode As Boolean = False
    Dim ProductID As String = ""
    Dim RequestID As String = ""
    Dim licCount As Integer
    Private initializing As Boolean
    Private LicenseMachineName As String
    Private LicenseDomainName As String
    Private licComponents As ЛИСЭНСЬ.Components = New ЛИСЭНСЬ.Components

    Private curLicCount As String
    Private machineID As String
    Private licenseProductID As String
    Private licenseCompanyName As String
    Private firstName As String
    Private lastName As String
    Private email As String
    Private phone As String
    Private licenseRequestID As String
    Private machineName As String
    Private domainName As String

    Private WithEvents Cloud As New WsMigration.WSMigration
    Private _CloudReady As Boolean = False
    Private _messageSentViaClound As Boolean = False

    Private components As System.ComponentModel.IContainer

    Sub New()
        PureComponents.EntrySet.Controls.Licensing.RunTimeLicenseKey = "XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX-XXXX"
        ' initializing stays True until InitializeComponent returns, marking the span in which the
        ' controls are being built.
        initializing = True
        Try

            ' Retrieving Original Values
            If String.IsNullOrEmpty(licComponents.GetVar("TS_KEYDATA_00")) Then
                licComponents.SetVar("TS_KEYDATA_00", "MMM50")
            End If
        Catch ex As Exception
            MsgBox("The License Manager exe is not running or the install is damaged. Please try again or reinstall the application. Error: " & ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "License Manager")

            ' End follows Close so the whole application stops, instead of going on to build a
            ' form whose variable store failed.
            Me.Close()
            End
        End Try

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        initializing = False
    End Sub

#Region "Navigation Panel Event Handlers"
    Private Sub taskpanelLicensing_ItemClicked(ByVal sender As Object, _
            ByVal e As PureComponents.EntrySet.Controls.ItemClickEventArgs) Handles taskpanelLicensing.ItemClicked
        If e.Item Is taskImport Then


            Dim LicenseTextX As String = licComponents.GetVar("TS_KEYDATA_33")
            ' A non-empty TS_KEYDATA_33 is shown verbatim as the pending message, and the pending
            ' page is selected instead of the request page.
            If String.IsNullOrEmpty(LicenseTextX) Then
                Me.lblPendingTransferMessage.Hide()
                tabMain.SelectedTab = tabpageGenerateTransferRequest.Tab
            Else
                lblPendingTransferMessage.Text = LicenseTextX
                lblPendingTransferMessage.Show()
                tabMain.SelectedTab = tabpageTransferPending.Tab
            End If

        ElseIf e.Item Is taskExport Then
            tabMain.SelectedTab = tabpageExportLicenses.Tab
        ElseIf e.Item Is taskInstallLicense Then
            tabMain.SelectedTab = tabpageInstallLicense.Tab
        ElseIf e.Item Is taskRequest Then
            ' The machine ID field is refreshed from TS_MACID every time the request task is
            ' chosen.
            txtMachineID.Text = licComponents.GetVar("TS_MACID")
            tabMain.SelectedTab = tabpageRequesterInformation.Tab
        ElseIf e.Item Is taskView Then
            tabMain.SelectedTab = tabpageLicenseView.Tab
        End If

        ' btnReturn is shown after any click, including items that match none of the tasks above.
        btnReturn.Show()
    End Sub
#End Region

End Class

End Namespace
