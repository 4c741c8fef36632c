Imports System.IO
Imports Ellerix.MMMCommon
Imports Ellerix.CommonClasses.Compression
Namespace Ellerix.Licensing.MMMLicenseWizard

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Private Variables And Properties "

    '------------------------------------------------------------------------------
    ' This variable is where the settings are stored.  We use the ЛИСЭНСЬ 
    ' object as a place to store the licensing information.
    '------------------------------------------------------------------------------

#End Region

    Private Sub btnImportLicenses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportLicenses.Click
        If String.IsNullOrEmpty(licComponents.GetVar("TS_KEYDATA_33")) Then
            MsgBox("There are no pending license transfers with which to process this export file.  Perhaps this export file is for some other workstation?", MsgBoxStyle.Information)
            Exit Sub
        End If
        OFD.Title = "Select a license export file..."
        OFD.Filter = EnumAndConstant.LicensexportFileTypeFilter(My.Application.IsOem)
        OFD.FilterIndex = 1
        OFD.AddExtension = True
        If OFD.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            Dim components As ЛИСЭНСЬ.Components

            ' make sure user selected something
            If OFD.FileName.Length > 6 Then
                '
                'Read the export file and extract the data to be loaded.
                '
                'Read the export key into a string.
                Dim MachineKey As String = ""
                Dim suiteExportCount As Integer = 0
                Dim exportDomainName As String = ""
                Dim exportMachineName As String = ""
                Dim CurrentKey As String = ""
                Dim componentLicense As String = ""
                Dim componentLic As ЛИСЭНСЬ.Components.ComponentLicense = Nothing

                Try
                    Dim SS As FileStream = New FileStream(OFD.FileName, FileMode.Open)
                    Dim KD As BinaryReader = New BinaryReader(SS)
                    ' Read the data from the file into a byte array.
                    Dim buf() As Byte = KD.ReadBytes(CInt(SS.Length))

                    'Decompress the file.
                    Dim securityString() As Byte = SevenZipHelper.Decompress(buf)
                    Try

                        components = New ЛИСЭНСЬ.Components
                    Catch ex As Exception
                        components = New ЛИСЭНСЬ.Components("MMM|PFMM", "0|0", "True|True", "False|False")
                    End Try

                    For Each lic As ЛИСЭНСЬ.Components.ComponentLicense In components
                        componentLicense &= "  " & lic.Name & IIf(lic.IsEval, "(Eval)", "") & ":" & IIf(lic.IsUnlimited, "Unlimited", lic.MeterCount)
                    Next

                    ' convert our file data to Unicode String and Split 
                    Dim securityKey As String = System.Text.Encoding.Unicode.GetString(securityString)

                    ' clear allocated memory for byte arrays before we assign new data
                    securityString = New Byte() {}
                    Dim FileData() As Byte = New Byte() {}

                    SS.Close()
                    'Holds the export file data. MachineKey;DecompressedID;Date/Time
                    '
                    'Check the tag LICENSE.TRANSFER.EXPORT: to be sure we are dealing with an
                    'export key and nothing else.
                    '

                    If Not securityKey.StartsWith("LICENSE.TRANSFER.EXPORT:") Then
                        Exit Sub
                    Else
                        securityKey = securityKey.Substring(securityKey.IndexOf(Chr(13) & Chr(10)) + 2)
                        Dim lines() As String = securityKey.Split(New String() {Chr(13) & Chr(10)}, StringSplitOptions.None)
                        securityKey = Nothing
                        MachineKey = lines(0)
                        Dim decompressedID As String = lines(1)
                        CurrentKey = lines(2)
                        suiteExportCount = Integer.Parse(lines(3))
                        exportDomainName = lines(11)
                        exportMachineName = lines(10)
                        If lines.Length > 11 Then
                            componentLic = New ЛИСЭНСЬ.Components.ComponentLicense(lines(12), lines(13), lines(15), lines(14))
                            If components.ComponentExists(componentLic.Name) Then
                                With components(componentLic.Name)
                                    .MeterCount += componentLic.MeterCount
                                    .IsEval = componentLic.IsEval
                                    .IsUnlimited = componentLic.IsUnlimited
                                End With
                            Else
                                components.Add(componentLic)
                            End If
                            components.SaveChanges()
                            licComponents.Load()
                        End If
                        lines = New String() {}
                        btnInstallLicense.Enabled = True
                    End If
                Catch ex As Exception

                End Try

                '
                'Check the machine key against the keys already installed on this workstation.
                '
                Dim StartingLicenses As String = licComponents.GetVar("TS_KEYDATA_99")
                If Not String.IsNullOrEmpty(StartingLicenses) Then
                    If StartingLicenses.IndexOf(MachineKey & ";") >= 0 Then
                        grpImportFailed.GroupTitle = "Import Failed!"
                        lblImportFailedMessage.Text = "This license export has already been installed on this workstation and cannot be installed again.  If you need more licenses please contact " & EnumAndConstant.ContactEmail(My.Application.IsOem) & "."
                        tabMain.SelectedTab = tabpageImportFailed.Tab
                    ElseIf Not String.IsNullOrEmpty(licComponents.GetVar("TS_CURRENT_KEY")) Then
                        'Add license and regen the current license key for the workstation
                        Try
                            'Perform the transfer of the license designated by machine key, change current key
                            'Error if transfer already performed, no new license key yet supplied after this 
                            'transfer's request key was generated.
                            If String.IsNullOrEmpty(CurrentKey) Then
                                MsgBox("The license export file is malformed...something happened during the export.  Please send this file to support@vendor.example for analysis.  Also generate and send a license request so that we can replace these exported licenses for you.", MsgBoxStyle.Exclamation, "License Export Issue")
                                grpImportFailed.GroupTitle = "Import Failed...Export file corrupt"
                                lblImportFailedMessage.Text = "Import Failed.  The export file is malformed or corrupted."
                            Else
                                'Update the license key
                                licComponents.SetVar("TS_CURRENT_KEY", CurrentKey)
                                If StartingLicenses = licComponents.GetVar("TS_KEYDATA_99") Then  ' transfer has not been performed
                                    Dim q As Integer
                                    If Integer.TryParse(licComponents.GetVar("TS_KEYDATA_01"), q) Then
                                        'Update current license count
                                        licComponents.SetVar("TS_KEYDATA_01", suiteExportCount + q)
                                        licComponents.SetVar("TS_KEYDATA_99", StartingLicenses & MachineKey & ";")
                                        'Update report screen for installation
                                        txtQuantityBefore.Text = "Suite:" & q & componentLicense
                                        Dim additionalLicenses As String = ""
                                        If Not componentLic Is Nothing Then
                                            additionalLicenses &= "  " & componentLic.Name & IIf(componentLic.IsEval, "(Eval)", "") & ":" & IIf(componentLic.IsUnlimited, "Unlimited", componentLic.MeterCount)
                                        End If
                                        txtQuantityImported.Text = "Suite:" & suiteExportCount & additionalLicenses
                                        'Clear the pending transfer records
                                        licComponents.SetVar("TS_KEYDATA_33", "")
                                        txtCurrentLicenseCount.Text = "Suite:" & licComponents.GetVar("TS_KEYDATA_01")
                                        For Each l As ЛИСЭНСЬ.Components.ComponentLicense In components
                                            txtCurrentLicenseCount.Text &= "  " & l.Name & IIf(l.IsEval, "(Eval)", "") & ":" & IIf(l.IsUnlimited, "Unlimited", l.MeterCount)
                                        Next

                                        tabMain.SelectedTab = tabpageImportSuccess.Tab
                                        'Save changes
                                        licComponents.SaveChanges()
                                    Else
                                        grpImportFailed.GroupTitle = "Import Failed!"
                                        lblImportFailedMessage.Text = "There is a problem with the license information on this workstation.  Could not obtain the current license count.  Please contact " & EnumAndConstant.ContactEmail(My.Application.IsOem) & " for assistance"
                                        tabMain.SelectedTab = tabpageImportFailed.Tab
                                    End If
                                Else
                                    grpImportFailed.GroupTitle = "Import Failed!"
                                    lblImportFailedMessage.Text = "There is a problem with this license or with this installation.  Please contact " & EnumAndConstant.ContactEmail(My.Application.IsOem) & " for further assistance."
                                    tabMain.SelectedTab = tabpageImportFailed.Tab
                                End If
                            End If
                        Catch ex As Exception
                            grpImportFailed.GroupTitle = "Import Failed!"
                            lblImportFailedMessage.Text = "Could not install the license key.  The most likely cause is that this license export file is for use with a different workstation.  License export files can only be imported on to the workstation that generated the the transfer request.  This export file was generated from a request by a computer named: " & exportMachineName & " in the " & exportDomainName & " domain."
                            tabMain.SelectedTab = tabpageImportFailed.Tab
                            Exit Sub
                        End Try
                    Else
                        grpImportFailed.GroupTitle = "Import Failed!"
                        lblImportFailedMessage.Text = "There is a problem with this license or with this installation.  Please contact " & EnumAndConstant.ContactEmail(My.Application.IsOem) & " for further assistance."
                        tabMain.SelectedTab = tabpageImportFailed.Tab
                        Exit Sub
                    End If
                Else
                    Dim oldKey As String = licComponents.GetVar("TS_CURRENT_KEY")

                    Try
                        'Update the license key
                        licComponents.SetVar("TS_CURRENT_KEY", CurrentKey)
                        licComponents.SetVar("TS_KEYDATA_01", suiteExportCount)
                        licComponents.SetVar("TS_KEYDATA_77", oldKey)
                        licComponents.SetVar("TS_KEYDATA_99", MachineKey & ";")
                        'Update report screen for installation
                        Dim additionalLicenses As String = ""
                        If Not componentLic Is Nothing Then
                            additionalLicenses &= "  " & componentLic.Name & IIf(componentLic.IsEval, "(Eval)", "") & ":" & IIf(componentLic.IsUnlimited, "Unlimited", componentLic.MeterCount)
                        End If
                        txtQuantityBefore.Text = "No current licenses"
                        txtQuantityImported.Text = "Suite:" & suiteExportCount & additionalLicenses
                        'Clear the pending transfer records
                        licComponents.SetVar("TS_KEYDATA_33", "")
                        txtCurrentLicenseCount.Text = "Suite:" & licComponents.GetVar("TS_KEYDATA_01")
                        For Each l As ЛИСЭНСЬ.Components.ComponentLicense In components
                            txtCurrentLicenseCount.Text &= "  " & l.Name & IIf(l.IsEval, "(Eval)", "") & ":" & IIf(l.IsUnlimited, "Unlimited", l.MeterCount)
                        Next

                        tabMain.SelectedTab = tabpageImportSuccess.Tab
                        'Save changes
                        components.SaveChanges()
                    Catch ex As Exception
                        grpImportFailed.GroupTitle = "Import Failed!"
                        lblImportFailedMessage.Text = "This export file could not be imported.  It may have already been imported and cannot be imported again or may not be valid for this workstation.  License keys can only be installed on the workstation that generated the request.  This license key was generated from a request by a computer named: " & exportMachineName & " in the " & exportDomainName & " domain.  If you need more licenses please contact " & EnumAndConstant.ContactEmail(My.Application.IsOem) & "."
                        tabMain.SelectedTab = tabpageImportFailed.Tab
                        Exit Sub
                    End Try

                End If
            End If

        End If

    End Sub

    Private Sub txtTransferRequestFileForExport_EditorButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs) Handles txtTransferRequestFileForExport.EditorButtonClick
        OFD.Title = "Select a license transfer request..."
        OFD.Filter = EnumAndConstant.LicnesTRFileTypeFilter(My.Application.IsOem)
        OFD.FilterIndex = 1
        OFD.AddExtension = True
        If OFD.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            If OFD.FileName.Length > 6 Then
                txtTransferRequestFileForExport.Text = OFD.FileName
            End If
        End If
    End Sub

    Private Sub txtTransferRequestFileForExport_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTransferRequestFileForExport.TextChanged
        timLTRX.Stop()
        If txtTransferRequestFileForExport.TextLength <> 0 Then
            timLTRX.Start()
        Else
            ' The user erases the text, but the control is still expanded
            ' Need to collapse the control and reset it
            fromCode = True
            grpAdjustQuantity.Expanded = False
            fromCode = False
        End If
    End Sub

    Private Sub timLTRX_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timLTRX.Tick
        timLTRX.Stop()
        Try
            Dim sr As StreamReader = File.OpenText(txtTransferRequestFileForExport.Text)
            Dim line As String = sr.ReadToEnd
            sr.Close()

            If String.IsNullOrEmpty(line) Then
                Exit Sub
            End If

            Dim b() As Byte = SevenZipHelper.Decompress(Convert.FromBase64String(line.Replace(Chr(13), "").Replace(Chr(10), "").Replace(Chr(32), "").Replace(Chr(9), "")))
            If b.Length = 0 Then
                Exit Sub
            End If

            Dim i As Int32 = BitConverter.ToInt32(b, 0)
            Dim securitybytes() As Byte = Array.CreateInstance(GetType(Byte), i)
            Buffer.BlockCopy(b, 4, securitybytes, 0, i)

            Dim sb As New System.Text.StringBuilder
            sb.AppendLine(System.Text.Encoding.Unicode.GetString(securitybytes))
            If Not sb.ToString.StartsWith("LICENSE.TRANSFER.REQUEST:") Then
                Exit Sub
            End If

            Dim parts() As String = sb.ToString.Split(New String() {Chr(13) & Chr(10)}, StringSplitOptions.RemoveEmptyEntries)
            For Each part As String In parts
                If part.StartsWith("Machine ID = ") Then
                    machineID = part.Split(New String() {" = "}, StringSplitOptions.None)(1)
                ElseIf part.StartsWith("Product ID = ") Then
                    licenseProductID = part.Split(New String() {" = "}, StringSplitOptions.None)(1)
                ElseIf part.StartsWith("Company Name = ") Then
                    licenseCompanyName = part.Split(New String() {" = "}, StringSplitOptions.None)(1)
                ElseIf part.StartsWith("First Name = ") Then
                    firstName = part.Split(New String() {" = "}, StringSplitOptions.None)(1)
                ElseIf part.StartsWith("Last Name = ") Then
                    lastName = part.Split(New String() {" = "}, StringSplitOptions.None)(1)
                ElseIf part.StartsWith("Email Address = ") Then
                    email = part.Split(New String() {" = "}, StringSplitOptions.None)(1)
                ElseIf part.StartsWith("Phone Number = ") Then
                    phone = part.Split(New String() {" = "}, StringSplitOptions.None)(1)
                ElseIf part.StartsWith("RequestID = ") Then
                    licenseRequestID = part.Split(New String() {" = "}, StringSplitOptions.None)(1)
                ElseIf part.StartsWith("Machine Name = ") Then
                    machineName = part.Split(New String() {" = "}, StringSplitOptions.None)(1)
                ElseIf part.StartsWith("Domain Name = ") Then
                    domainName = part.Split(New String() {" = "}, StringSplitOptions.None)(1)
                End If
            Next

            Dim requestsHandled As String = licComponents.GetVar("TS_KEYDATA_66")
            If Not String.IsNullOrEmpty(requestsHandled) AndAlso requestsHandled.IndexOf(licenseRequestID) >= 0 Then
                btnExportNow.Enabled = False
                MsgBox("Licenses have already been exported from this workstation for the selected transfer request.  If you need to export more licenses, you will need to create a new transfer request.", MsgBoxStyle.Information, "License Export")
                txtTransferRequestFileForExport.Clear()

                Exit Sub
            End If
            If Not String.IsNullOrEmpty(licComponents.GetVar("TS_KEYDATA_20")) Then
                grpAdjustQuantity.Text = "Select Export Quantity                         Choose Component To Export"
                cboComponentExport.Show()
                Dim componentsDB As New ЛИСЭНСЬ.Components
                cboComponentExport.Items.Clear()
                For Each lic As ЛИСЭНСЬ.Components.ComponentLicense In componentsDB
                    cboComponentExport.Items.Add(lic.Name).DataValue = lic
                Next
                cboComponentExport.SelectedIndex = -1
                cboComponentExport.Text = "MMM"
            Else
                grpAdjustQuantity.Text = "Select Export Quantity"
                cboComponentExport.Hide()
                curLicCount = licComponents.GetVar("TS_KEYDATA_01")
                txtAvailableQuantity.Text = curLicCount
                If Integer.TryParse(curLicCount, scrollQuantity.Maximum) Then
                    scrollQuantity.LargeChange = CInt(scrollQuantity.Maximum * 0.1)
                    scrollQuantity.Maximum += scrollQuantity.Maximum - scrollQuantity.MaximumDragValue
                Else
                    Exit Sub
                End If
            End If
            fromCode = True
            grpAdjustQuantity.Expanded = True
            fromCode = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cboComponentExport_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboComponentExport.SelectionChanged
        If Not initializing Then
            If cboComponentExport.SelectedIndex = -1 Then
                grpAdjustQuantity.Expanded = False
                btnExportNow.Enabled = False
                Exit Sub
            End If
            fromCode = True
            grpAdjustQuantity.Expanded = True
            btnExportNow.Enabled = False
            grpAdjustQuantity.Text = "Select Export Quantity                         Choose Component To Export"
            Dim lic As ЛИСЭНСЬ.Components.ComponentLicense = DirectCast(cboComponentExport.SelectedItem.DataValue, ЛИСЭНСЬ.Components.ComponentLicense)
            If lic.IsEval Then
                grpAdjustQuantity.Expanded = False
                grpAdjustQuantity.Text = "Evaluation Licenses Cannot Be Exported"
            ElseIf lic.IsUnlimited Then
                txtAvailableQuantity.Text = "Unlimited"
                txtExportQuantity.Text = "None"
                scrollQuantity.Maximum = 1
                scrollQuantity.LargeChange = 1
                scrollQuantity.Maximum += scrollQuantity.Maximum - scrollQuantity.MaximumDragValue
            Else
                Dim max As Integer = lic.MeterCount
                txtAvailableQuantity.Text = lic.MeterCount
                txtExportQuantity.Text = 0
                scrollQuantity.Maximum = max
                scrollQuantity.LargeChange = CInt(scrollQuantity.Maximum * 0.1)
                scrollQuantity.Maximum += scrollQuantity.Maximum - scrollQuantity.MaximumDragValue
            End If
            fromCode = False
        End If
    End Sub

End Class
End Namespace
