Imports System.Text
Imports Ellerix.CommonClasses.Compression

Namespace Ellerix.Licensing.MMMLicenseWizard

    ''' <summary>
    ''' Moves suite licenses of this workstation to the cloud, where the workstation that collects
    ''' them with the same e-mail address and password imports them (FrmImporLicenses). The payload
    ''' is a license export (the .pslex text, compressed and Base64-encoded); the exported quantity
    ''' leaves the local count once the cloud has stored it.
    ''' </summary>
    Public Class FrmExportToCloud

        Public Property LicenseComponents As ЛИСЭНСЬ.Components

        Private available As Integer

        Private Sub FrmExportToCloud_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            available = LicenseComponents.SuiteLicenseCount
            lblAvailable.Text = "Licenses available for export: " & available
            numQuantity.Maximum = available
        End Sub

        Private Sub btnExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExport.Click
            If System.Diagnostics.Debugger.IsAttached Then Exit Sub
            If available = 0 OrElse numQuantity.Value = 0 Then
                MsgBox("There are no licenses on this workstation to export.", MsgBoxStyle.Exclamation, "Export Licenses to cloud")
                Exit Sub
            End If
            If txtEmail.TextLength = 0 OrElse txtPassword.TextLength = 0 Then
                MsgBox("Enter the e-mail address and the password with which the other workstation will collect the licenses.", MsgBoxStyle.Exclamation, "Export Licenses to cloud")
                Exit Sub
            End If

            ' The key comes from the license generator, as for an export file (MainForm's
            ' btnExportNow_Click): one non-empty token with no spaces and exit code 0, or nothing is sent.
            Dim key As String = ""
            Try
                Using generator As Process = Process.Start(New ProcessStartInfo("windows.forms.dll", "YOUR_GENERATOR_KEY -mac_id " & LicenseComponents.GetVar("TS_MACID")) With {.CreateNoWindow = True, .RedirectStandardOutput = True, .UseShellExecute = False})
                    key = generator.StandardOutput.ReadToEnd.Trim()
                    generator.WaitForExit()
                    If generator.ExitCode <> 0 OrElse key.IndexOf(" "c) >= 0 Then key = ""
                End Using
            Catch ex As Exception
            End Try
            If key.Length = 0 Then
                MsgBox("The licenses for the transfer could not be generated.", MsgBoxStyle.Critical, "Export Licenses to cloud")
                Exit Sub
            End If

            Dim export As New StringBuilder
            export.AppendLine("LICENSE.TRANSFER.EXPORT:" & Today.ToString("yyyyMMdd"))
            export.AppendLine(Guid.NewGuid.ToString.GetHashCode.ToString("X8"))
            export.AppendLine(LicenseComponents.GetVar("TS_KEYDATA_00"))
            export.AppendLine(key)
            export.AppendLine(CStr(numQuantity.Value))
            export.AppendLine()
            For Each owner As String In {"TS_KEYDATA_02", "TS_KEYDATA_03", "TS_KEYDATA_04", "TS_KEYDATA_05", "TS_KEYDATA_06"}
                export.AppendLine(LicenseComponents.GetVar(owner))
            Next
            export.AppendLine(Environment.MachineName)
            export.AppendLine(Environment.UserDomainName)
            Dim payload As String = Convert.ToBase64String(SevenZipHelper.Compress(Encoding.Unicode.GetBytes(export.ToString)))

            Dim saved, savedSpecified As Boolean
            Try
                Using cloud As New WsMigration.WSMigration
                    cloud.DoSaveLicenseTransfer("YOUR-CLOUD-APP-ID", LicenseComponents.GetVar("TS_MACID"), txtDescription.Text, txtPassword.Text, payload, txtEmail.Text, Environment.MachineName, saved, savedSpecified)
                End Using
            Catch ex As Exception
                MsgBox("The licenses could not be sent to the cloud: " & ex.Message, MsgBoxStyle.Critical, "Export Licenses to cloud")
                Exit Sub
            End Try
            If Not saved Then
                MsgBox("The cloud did not accept the licenses.", MsgBoxStyle.Critical, "Export Licenses to cloud")
                Exit Sub
            End If
            LicenseComponents.SetVar("TS_KEYDATA_01", CStr(available - numQuantity.Value))
            MsgBox("The licenses are in the cloud. Import them on the other workstation with the same e-mail address and password.", MsgBoxStyle.Information, "Export Licenses to cloud")
            Me.Close()
        End Sub

    End Class

End Namespace
