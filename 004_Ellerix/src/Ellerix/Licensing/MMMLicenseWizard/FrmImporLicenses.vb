Imports System.Text
Imports Ellerix.CommonClasses.Compression

Namespace Ellerix.Licensing.MMMLicenseWizard

    ''' <summary>
    ''' Collects from the cloud the licenses that another workstation exported there
    ''' (FrmExportToCloud) under an e-mail address and password, and adds the chosen transfer to
    ''' this workstation's license store. The transfer is taken out of the cloud only once the store
    ''' holds the new count.
    ''' </summary>
    Public Class FrmImporLicenses

        Public Property LicenseComponents As ЛИСЭНСЬ.Components

        Private Sub btnCheck_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCheck.Click
            lstTransfers.Items.Clear()
            Dim transfers() As WsMigration.LicenseTransfer
            Try
                Using cloud As New WsMigration.WSMigration
                    transfers = cloud.CheckForPendingLicenseRequest("YOUR-CLOUD-APP-ID", txtEmail.Text, txtPassword.Text)
                End Using
            Catch ex As Exception
                MsgBox("The cloud could not be asked for license transfers: " & ex.Message, MsgBoxStyle.Critical, "Import licenses from cloud")
                Exit Sub
            End Try
            If transfers Is Nothing OrElse transfers.Length = 0 Then
                MsgBox("There are no license transfers in the cloud for this e-mail address and password.", MsgBoxStyle.Information, "Import licenses from cloud")
                Exit Sub
            End If
            lstTransfers.DisplayMember = "Description"
            lstTransfers.Items.AddRange(transfers)
            lstTransfers.SelectedIndex = 0
        End Sub

        Private Sub btnImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImport.Click
            Dim transfer = TryCast(lstTransfers.SelectedItem, WsMigration.LicenseTransfer)
            If transfer Is Nothing Then Exit Sub
            ' As for an export file (MainForm's btnImportLicenses_Click): only with a pending transfer
            ' request, and a transfer installed once (TS_KEYDATA_99) is not installed again.
            If String.IsNullOrEmpty(LicenseComponents.GetVar("TS_KEYDATA_33")) Then
                MsgBox("There are no pending license transfers with which to process this export.  Perhaps this export is for some other workstation?", MsgBoxStyle.Information, "Import licenses from cloud")
                Exit Sub
            End If

            ' The payload is a license export: header, request ID, product ID, key, quantity, ...
            Dim lines() As String = Encoding.Unicode.GetString(SevenZipHelper.Decompress(Convert.FromBase64String(transfer.PayLoad))).Split(New String() {vbCrLf}, StringSplitOptions.None)
            If Not lines(0).StartsWith("LICENSE.TRANSFER.EXPORT:") Then
                MsgBox("The license transfer is malformed.", MsgBoxStyle.Exclamation, "Import licenses from cloud")
                Exit Sub
            End If
            Dim installed As String = LicenseComponents.GetVar("TS_KEYDATA_99")
            If Not String.IsNullOrEmpty(installed) AndAlso installed.IndexOf(lines(1) & ";") >= 0 Then
                MsgBox("This license export has already been installed on this workstation and cannot be installed again.", MsgBoxStyle.Exclamation, "Import licenses from cloud")
                Exit Sub
            End If
            Dim count As Integer = Integer.Parse(lines(4))
            Dim before As Integer = LicenseComponents.SuiteLicenseCount

            LicenseComponents.SetVar("TS_CURRENT_KEY", lines(3))
            ' As for an export file: the transfer goes on only while the store's installed list is unchanged.
            If installed <> LicenseComponents.GetVar("TS_KEYDATA_99") Then
                MsgBox("There is a problem with this license or with this installation.", MsgBoxStyle.Exclamation, "Import licenses from cloud")
                Exit Sub
            End If
            LicenseComponents.SetVar("TS_KEYDATA_01", CStr(before + count))
            If LicenseComponents.SuiteLicenseCount <> before + count Then
                MsgBox("The license store of this workstation did not accept the licenses. The transfer stays in the cloud.", MsgBoxStyle.Exclamation, "Import licenses from cloud")
                Exit Sub
            End If
            LicenseComponents.SetVar("TS_KEYDATA_99", installed & lines(1) & ";")
            LicenseComponents.SetVar("TS_KEYDATA_33", "")

            Dim deleted, deletedSpecified As Boolean
            Using cloud As New WsMigration.WSMigration
                cloud.DeleteLicenseRequest("YOUR-CLOUD-APP-ID", transfer, deleted, deletedSpecified)
            End Using
            MsgBox(count & " licenses were imported." & If(deleted, "", " The transfer could not be taken out of the cloud."), MsgBoxStyle.Information, "Import licenses from cloud")
            Me.Close()
        End Sub

    End Class

End Namespace
