' Exports licenses to a transfer file, tracks whether the cloud service is reachable, and sends
' license requests through the cloud email call. The export handler checks a list of request IDs
' already used on this workstation, runs an external generator with the machine ID, and writes a
' compressed text record. It then deducts the exported quantity from a component license or from
' the stored key data. The scroll handler keeps the quantity text and the export button in step,
' and the fromCode flag lets only code collapse the quantity group. Load starts an asynchronous
' readiness check whose completion sets _CloudReady, which the cloud task handlers read and the
' send failure path clears.
Imports Ellerix.CommonClasses.Compression
Imports Ellerix.MMMCommon
Imports System.ComponentModel
Imports System.Text
Imports System.Threading
Namespace Ellerix.Licensing.MMMLicenseWizard
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Locals"

#End Region

    'Required by the Windows Form Designer

#Region "Export licens controls"
    ''' <summary>
    ''' Each check returns early on failure. Nothing is written or deducted unless a path was
    ''' chosen, the generator succeeded and a quantity is set.
    ''' </summary>
    Private Sub btnExportNow_Click(ByVal sender As Object, _
                                   ByVal e As EventArgs) Handles btnExportNow.Click

        ' Under an attached debugger the handler returns at once and no export happens.
        If System.Diagnostics.Debugger.IsAttached Then
            Exit Sub
        End If

        If System.Diagnostics.Debugger.IsAttached Then Exit Sub

        ' Holds request IDs, each followed by ";", and is appended after every successful
        ' non-component export. For example, "" becomes "R1;", and a second export for R1 then
        ' stops here.
        Dim exportedLicenseWorkstations As String = licComponents.GetVar("TS_KEYDATA_66")

        If Not String.IsNullOrEmpty(exportedLicenseWorkstations) AndAlso exportedLicenseWorkstations.IndexOf(Me.licenseRequestID & ";") >= 0 Then
            btnExportNow.Enabled = False
            MsgBox("Licenses have already been exported from this workstation for the selected transfer request.  " _
                 & "If you need to export more licenses, you will need to create a new transfer request.", _
                  MsgBoxStyle.Information, _
                  "License Export")

            ' Clearing the transfer request path makes the user load a transfer request file again
            ' before another export.
            txtTransferRequestFileForExport.Clear() 'so we corce the import of transfer request file
            Return
        End If

        ' A zero quantity or an empty export text disables the button instead of exporting.
        If Me.scrollQuantity.Value = 0 OrElse String.IsNullOrEmpty(txtExportQuantity.Text) Then
            btnExportNow.Enabled = False
            Exit Sub
        End If

        If Me.scrollQuantity.Value > Me.scrollQuantity.Maximum Then
            Me.btnExportNow.Enabled = False
            Exit Sub
        End If

        Dim path As String
        With SFD
            .Title = "Select a name and location for the license export file..."
            .Filter = EnumAndConstant.LicensexportFileTypeFilter(My.Application.IsOEM)
            .FilterIndex = 1
            .AddExtension = True
            ' The default name joins the machine name with the year and the two-digit month and
            ' day, so month 3 becomes "03".
            .FileName = "Exported From." & System.Environment.MachineName & "." & Today.Year & Today.Month.ToString("D2") & Today.Day.ToString("D2") & ".pslex"

            ' Cancelling the dialog leaves all state unchanged and the button enabled.
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub

            If Not String.IsNullOrEmpty(.FilterIndex) Then
                path = .FileName
            Else
                Exit Sub
            End If
        End With

        ' Without a machine ID, no generator is run and no file is written.
        If machineID.Length = 0 Then Exit Sub

        'generate licenses on-the-fly 
        Dim psPSIMLicense As New ProcessStartInfo("windows.forms.dll")

        ' The machine ID is passed as an argument, and the generator's standard output becomes the
        ' license line of the export file.
        psPSIMLicense.Arguments = "YOUR_GENERATOR_KEY -mac_id " & machineID
        psPSIMLicense.CreateNoWindow = True
        psPSIMLicense.RedirectStandardOutput = True
        ' UseShellExecute must be False for RedirectStandardOutput to take effect.
        psPSIMLicense.UseShellExecute = False

        Dim pPSIMLicense As New Process
        pPSIMLicense.StartInfo = psPSIMLicense
        pPSIMLicense.Start()
        Dim result As String = ""

        ' Polls every 100 ms on the UI thread until the generator exits, so the form does not
        ' repaint meanwhile. Output is read only after exit.
        Do Until pPSIMLicense.HasExited
            Thread.Sleep(100)
        Loop
        result = pPSIMLicense.StandardOutput.ReadToEnd.Trim()

        ' Output is accepted only when it is non-empty, contains no space and the exit code is 0.
        ' Any other result disables the export button and writes nothing.
        If result.IndexOf(" "c) = -1 AndAlso pPSIMLicense.ExitCode = 0 AndAlso result.Length > 0 Then

            ' Lines are, in order: a header with a date stamp, the request ID, the product ID, the
            ' generated license, the quantity, a blank line and seven contact and host fields. A
            ' component export adds its name, meter count, unlimited flag and eval flag.
            Dim sb As New StringBuilder
            sb.AppendLine("LICENSE.TRANSFER.EXPORT:" & Today.Year & Today.Month.ToString("D2") & Today.ToString("D2"))
            sb.AppendLine(licenseRequestID)
            sb.AppendLine(licenseProductID)
            sb.AppendLine(result)

            ' A component export writes 0 here and carries its real count in the trailing
            ' component lines.
            If Me.cboComponentExport.Visible Then
                sb.AppendLine(0)
            Else
                sb.AppendLine(scrollQuantity.Value)
            End If


            sb.AppendLine()
            sb.AppendLine(licenseCompanyName)
            sb.AppendLine(firstName)
            sb.AppendLine(lastName)
            sb.AppendLine(email)
            sb.AppendLine(phone)
            sb.AppendLine(machineName)
            sb.AppendLine(domainName)

            Dim fileContent As Byte()

            If Me.cboComponentExport.Visible Then
                Dim component As ЛИСЭНСЬ.Components.ComponentLicense = Me.cboComponentExport.SelectedItem.DataValue
                sb.AppendLine(component.Name)
                'If unlimited & selected quantity = 1 we switch to quantity 0 (not applicable)
                If component.IsUnlimited Then
                    ' For an unlimited component, only a quantity of 1 appends the trailing lines:
                    ' count 0, unlimited True, eval False. Any other quantity leaves the record
                    ' ending at the component name.
                    If scrollQuantity.Value = 1 Then
                        sb.AppendLine(0)
                        sb.AppendLine("True")
                        sb.AppendLine("False")
                    End If
                Else
                    'MeterCount = quantity, IsUnlimmited = False, idEval = False
                    sb.AppendLine(scrollQuantity.Value)
                    sb.AppendLine("False")
                    sb.AppendLine("False")
                End If
            End If
            ' The text is encoded as UTF-16 (Encoding.Unicode) before compression, so the reader
            ' must decode it the same way.
            fileContent = SevenZipHelper.Compress(System.Text.Encoding.Unicode.GetBytes(sb.ToString))
            Dim FS As New IO.FileStream(path, IO.FileMode.Create)
            FS.Write(fileContent, 0, fileContent.Length)
            FS.Close()

            ' Deduction comes after the file is written, so an exception while writing leaves
            ' every count unchanged.
            If Me.cboComponentExport.Visible Then
                Dim slc As ЛИСЭНСЬ.Components.ComponentLicense = Me.cboComponentExport.SelectedItem.DataValue
                ' Evaluation components are never deducted.
                If Not slc.IsEval Then
                    ' A fresh component collection is loaded. The match is found by name, changed
                    ' in place and persisted with SaveChanges.
                    Dim components As New ЛИСЭНСЬ.Components
                    For Each co As ЛИСЭНСЬ.Components.ComponentLicense In components
                        If co.Name.Equals(slc.Name) Then
                            If slc.IsUnlimited Then
                                ' Exporting an unlimited component with quantity 1 leaves this
                                ' workstation with a limited count of 0. Other quantities leave it
                                ' unchanged.
                                If Me.scrollQuantity.Value = 1 Then
                                    co.IsUnlimited = False
                                    co.MeterCount = 0
                                Else
                                    Exit For
                                End If
                            Else
                                ' A limited component loses the exported amount. For example, a
                                ' meter count of 10 with 4 exported becomes 6.
                                co.MeterCount -= scrollQuantity.Value
                                co.IsUnlimited = False
                            End If
                            Exit For
                        End If
                    Next
                    components.SaveChanges()
                End If
            Else
                ' The stored count is parsed, reduced and written back as text. For example, "10"
                ' with 3 exported becomes "7". A non-numeric value makes Integer.Parse throw.
                licComponents.SetVar("TS_KEYDATA_01", (Integer.Parse(licComponents.GetVar("TS_KEYDATA_01")) - scrollQuantity.Value).ToString)
                ' Appends the request ID so the check at the top blocks a second export for the
                ' same request.
                licComponents.SetVar("TS_KEYDATA_66", exportedLicenseWorkstations & licenseRequestID & ";")
            End If


            MsgBox("The license export file has been created.  This file should be copied to the requesting workstation for import.", MsgBoxStyle.Information)
            ' PerformClick runs btnReturn's own click handler.
            Me.btnReturn.PerformClick()
        Else
            Me.btnExportNow.Enabled = False
        End If
    End Sub

    Private Sub scrollQuantity_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles scrollQuantity.Scroll
        With Me
            ' When the available text is "Unlimited" or "None", the scroll acts as a two-position
            ' switch. Value 1 moves the unlimited license to the export side and enables export;
            ' value 0 moves it back and disables export.
            If .txtAvailableQuantity.Text = "Unlimited" OrElse .txtAvailableQuantity.Text = "None" Then
                If e.NewValue = 1 Then
                    .txtExportQuantity.Text = "Unlimited"
                    .txtAvailableQuantity.Text = "None"
                    .btnExportNow.Enabled = True
                ElseIf e.NewValue = 0 Then
                    .txtExportQuantity.Text = "None"
                    .txtAvailableQuantity.Text = "Unlimited"
                    .btnExportNow.Enabled = False
                End If
            Else
                ' For counted licenses, the export text mirrors the value, and export is enabled
                ' for any non-zero value.
                Me.btnExportNow.Enabled = Not e.NewValue = 0
                .txtExportQuantity.Text = e.NewValue
            End If

        End With
    End Sub

    ''' <summary>
    ''' Each time the export tab becomes visible, the quantity group is collapsed.
    ''' </summary>
    Private Sub tabpageExportLicenses_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tabpageExportLicenses.VisibleChanged
        If tabpageExportLicenses.Visible Then
            ' fromCode is raised around the change so grpAdjustQuantity_ExpandedStateChanging
            ' allows it. It is lowered again so clicks by the user stay blocked.
            Me.fromCode = True
            Me.grpAdjustQuantity.Expanded = False
            Me.fromCode = False
        End If
    End Sub
#End Region

#Region "Main form"

    ''' <summary>
    ''' Errors while disposing the cloud client are ignored so they cannot stop the form from
    ''' closing.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Me.Cloud IsNot Nothing Then
                Me.Cloud.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Starts the readiness check without waiting. The result arrives in
        ' Cloud_ServiceReadyCompleted, and until then _CloudReady keeps its prior value.
        Me.Cloud.ServiceReadyAsync("YOUR-CLOUD-APP-ID")

        If My.Application.IsOEM Then
            Me.Text = EnumAndConstant.Product_Name_LicenseManager
            Me.Icon = My.Resources.NP_Icon
        End If

        ' The label text is a format string whose placeholder receives the contact email chosen
        ' for OEM or standard builds.
        UltraLabel9.Text = String.Format(UltraLabel9.Text, EnumAndConstant.ContactEmail(My.Application.IsOEM))
    End Sub

    ''' <summary>
    ''' Cancels every expand or collapse of the group unless code has set fromCode.
    ''' </summary>
    Private Sub grpAdjustQuantity_ExpandedStateChanging(ByVal sender As Object, ByVal e As CancelEventArgs) Handles grpAdjustQuantity.ExpandedStateChanging
        If Not Me.fromCode Then
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "Cloud"
    ''' <summary>
    ''' Reading e.ServiceReadyResult throws when the asynchronous call failed, so the catch treats
    ''' any such failure as not ready.
    ''' </summary>
    Private Sub Cloud_ServiceReadyCompleted(ByVal sender As Object, ByVal e As WsMigration.ServiceReadyCompletedEventArgs) Handles Cloud.ServiceReadyCompleted
        Try
            _CloudReady = e.ServiceReadyResult
        Catch ex As Exception
            _CloudReady = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns the UTF-8 bytes of the text, used as the attachment content of the cloud request.
    ''' </summary>
    Private Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As New System.Text.UTF8Encoding()
        Return encoding.GetBytes(str)
    End Function


    Private Sub SendViaClound_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SendViaClound.Click
        ' Only one cloud send is allowed per form instance. _messageSentViaClound is set only
        ' after the call returns without an exception.
        If _messageSentViaClound Then
            MsgBox("Your request has already been sent via the cloud and cannot be sent more than once. You can use the 'Save License Request' option if you would like to send it again.", MsgBoxStyle.Information, "Request already Sent")
            Exit Sub
        End If
        ' The cursor is saved so the Finally block restores it on both success and failure.
        Dim currentCursor As Cursor = Cursor.Current
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim mailTo As New List(Of String)
            Dim mailCC As New List(Of String)

            mailTo.Add("licensing@vendor.example")
            mailCC.Add("Sales@vendor.example")

            ' The requester is copied only when an email address was entered.
            If Not String.IsNullOrEmpty(Me.txtEmailAddress.Text) Then
                mailCC.Add(Me.txtEmailAddress.Text)
            End If
            ' The attachment name joins the machine name, the user name and the current UTC date,
            ' with the ".request" extension.
            Me.Cloud.SendEmailwithAttachment("YOUR-CLOUD-APP-ID",
                                             "License request for " & Me.txtCompanyName.Text & " requested by " & Me.txtFirstName.Text & " " & Me.txtLastName.Text & " (" & Me.txtEmailAddress.Text & ")",
                                             "New License Request for " & Me.txtCompanyName.Text,
                                             StrToByteArray(Me.txtRequestData.Text),
                                             System.Environment.MachineName & "." & System.Environment.UserName & "." & Today.ToUniversalTime.ToString("yyyyddMM") & ".request",
                                             mailTo.ToArray(),
                                             mailCC.ToArray(),
                                             Nothing, False, False)
            Me._messageSentViaClound = True
            MsgBox("Your message was sent successfully via the cloud. A copy of the message was CC’ed to " & Me.txtEmailAddress.Text, MsgBoxStyle.Information, "Request Sent")
        Catch ex As Exception
            ' A failed send marks the cloud as unavailable and disables this button, so the cloud
            ' tasks are refused until the application restarts.
            _CloudReady = False
            Me.SendViaClound.Enabled = False
            Try
                ' Appends the time, message and stack trace to cloudExceptions.txt beside the
                ' executable. Any failure while logging is ignored so the user still sees the
                ' message.
                Dim x As String = My.Application.Info.DirectoryPath & "\cloudExceptions.txt"
                My.Computer.FileSystem.WriteAllText(x, Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
            Catch
            End Try
            MsgBox("Your message did not send successfully via the cloud. Please save the license request file to disk and email manually..", MsgBoxStyle.Critical, "Message send failed")
        Finally
            Me.Cursor = currentCursor
        End Try
    End Sub

#End Region

#Region "Cloud Task"
    ''' <summary>
    ''' Opens the cloud export dialog only when the readiness check succeeded, passing the shared
    ''' licComponents.
    ''' </summary>
    Private Sub TaskExportToCloud_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TaskExportToCloud.Click
        If Not Me._CloudReady Then
            MsgBox("The Ellerix Cloud service is not ready or this host does not have Internet access. In order to use this feature, the host must have Internet access. Note: The application must be restarted in order to recheck connectivity again.", MsgBoxStyle.Exclamation, "Cloud not available")
            Exit Sub
        End If
        Dim v As New FrmExportToCloud
        v.LicenseComponents = Me.licComponents
        v.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Uses the same gate as the export task and opens the import dialog with the shared
    ''' licComponents.
    ''' </summary>
    Private Sub TaskImportFromCloud_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TaskImportFromCloud.Click
        If Not Me._CloudReady Then
            MsgBox("The Ellerix Cloud service is not ready or this host does not have Internet access. In order to use this feature, the host must have Internet access. Note: The application must be restarted in order to recheck connectivity again.", MsgBoxStyle.Exclamation, "Cloud not available")
            Exit Sub
        End If
        Dim v As New FrmImporLicenses
        v.LicenseComponents = Me.licComponents
        v.ShowDialog(Me)
    End Sub

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposes the designer's component container before the base form releases its own
        ' resources.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
