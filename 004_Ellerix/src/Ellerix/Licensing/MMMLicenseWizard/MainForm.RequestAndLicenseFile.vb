Imports PureComponents.EntrySet
Imports PureComponents.EntrySet.Utility
Imports Microsoft.Win32

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace Ellerix.Licensing.MMMLicenseWizard
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Private Variables "

#End Region

#Region " Controls "
#End Region

    Private Sub btnGenerateRequest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGenerateRequest.Click
        'validate the fields...
        If txtFirstName.TextLength = 0 Then
            txtFirstName.Appearance.BorderColor = Color.Red
            txtFirstName.Focus()
            Exit Sub
        Else
            txtFirstName.Appearance.BorderColor = Color.Empty
        End If

        If txtLastName.TextLength = 0 Then
            txtLastName.Appearance.BorderColor = Color.Red
            txtLastName.Focus()
            Exit Sub
        Else
            txtLastName.Appearance.BorderColor = Color.Empty
        End If

        If txtCompanyName.TextLength = 0 Then
            txtCompanyName.Appearance.BorderColor = Color.Red
            txtCompanyName.Focus()
            Exit Sub
        Else
            txtCompanyName.Appearance.BorderColor = Color.Empty
        End If

        If txtEmailAddress.TextLength = 0 Then
            txtEmailAddress.Appearance.BorderColor = Color.Red
            txtEmailAddress.Focus()
            Exit Sub
        Else
            txtEmailAddress.Appearance.BorderColor = Color.Empty
        End If

        If txtPhoneNumber.TextLength = 0 Then
            txtPhoneNumber.Appearance.BorderColor = Color.Red
            txtPhoneNumber.Focus()
            Exit Sub
        Else
            txtPhoneNumber.Appearance.BorderColor = Color.Empty
        End If

        Dim sbRequestData As New StringBuilder()

        'Create the encrypted request...
        sbRequestData.AppendLine("Product ID = " & licComponents.GetVar("TS_KEYDATA_00"))
        sbRequestData.AppendLine("First Name = " & txtFirstName.Text)
        sbRequestData.AppendLine("Last Name = " & txtLastName.Text)
        sbRequestData.AppendLine("Company Name = " & txtCompanyName.Text)
        sbRequestData.AppendLine("Email Address = " & txtEmailAddress.Text)
        sbRequestData.AppendLine("Phone Number = " & txtPhoneNumber.Text)
        sbRequestData.AppendLine("Machine ID = " & txtMachineID.Text)
        sbRequestData.AppendLine("Machine Name = " & Environment.MachineName)
        sbRequestData.AppendLine("Domain Name = " & Environment.UserDomainName)
        sbRequestData.AppendLine("User Name = " & Environment.UserName)
        sbRequestData.AppendLine("RequestID = " & Guid.NewGuid.ToString.GetHashCode.ToString("X8"))

        'let's create a small buffer of the local env variables up to the loadcore var set, just incase we need it for verification later.
        Dim BFF As Runtime.Serialization.Formatters.Binary.BinaryFormatter
        BFF = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim ms As MemoryStream = New MemoryStream()

        Environment.SetEnvironmentVariable("OEMName", CStr(IIf(MMMCommon.EnumAndConstant.GetOEMStatus = True, MMMCommon.EnumAndConstant.strOEMName, "Ellerix")))

        BFF.Serialize(ms, Environment.GetEnvironmentVariables())

        'reset stream
        ms.Seek(0, SeekOrigin.Begin)

        'var for temp bytemergedarray; first fill 4 bytes with 32bit length - needed to demerge the data later...
        '...then add new data which fills up the array
        'ok we need here to append the length of the code
        Dim requestBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(sbRequestData.ToString)
        Dim memoryBytes As Byte() = New BinaryReader(ms).ReadBytes(CInt(ms.Length))

        Dim mergedBytesAr As Byte()
        mergedBytesAr = New System.Byte((requestBytes.Length + memoryBytes.Length + 4) - 1) {}

        System.Buffer.BlockCopy(BitConverter.GetBytes(requestBytes.Length), 0, mergedBytesAr, 0, 4)
        System.Buffer.BlockCopy(requestBytes, 0, mergedBytesAr, 4, requestBytes.Length)
        System.Buffer.BlockCopy(memoryBytes, 0, mergedBytesAr, 4 + requestBytes.Length, memoryBytes.Length)

        sbRequestData.Length = 0

        Dim bin As Byte() = CommonClasses.Compression.SevenZipHelper.Compress(mergedBytesAr)
        txtRequestData.Text = Convert.ToBase64String(bin)

        Dim substringlen As Integer = 0 'length of string to extract with substring
        For ch As Integer = 0 To txtRequestData.TextLength - 1 Step 38
            If txtRequestData.TextLength - ch >= 38 Then
                substringlen = 38
            Else
                substringlen = txtRequestData.TextLength - ch
            End If
            'break up the text into 38 character lines.
            sbRequestData.AppendLine(txtRequestData.Text.Substring(ch, substringlen))
        Next
        txtRequestData.Text = sbRequestData.ToString()


        If Not _CloudReady Then
            'not online.
            lblCloudStatus.Text = "Ellerix Cloud Status: Offline"
        End If
        SendViaClound.Enabled = _CloudReady

        'Select the next tab (enter license)
        tabMain.SelectedTab = tabpageSendRequest.Tab
    End Sub


    Private Sub btnReturn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReturn.Click
        tabMain.SelectedTab = Me.tabpageTaskSelection.Tab
        Me.lblInstalledSuccessfully.Hide()
        Me.btnReturn.Hide()
    End Sub


    Private Sub txtLicenseFile_EditorButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs) Handles txtLicenseFile.EditorButtonClick
        With OFD
            .Title = "Select a license file to install..."
            .Filter = MMMCommon.EnumAndConstant.LicenseFileTypeFilter(My.Application.IsOem)
            .FilterIndex = 1
            .AddExtension = True
            If .ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                txtLicenseFile.Text = .FileName
            End If
        End With
    End Sub


    Private Sub linkGenerateEmail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles linkCreateRequestFile.Click
        Dim requestFileSaveDialog As New SaveFileDialog
        requestFileSaveDialog.Title = "Select a location and filename for the request:"
        requestFileSaveDialog.AddExtension = True
        requestFileSaveDialog.DefaultExt = ".request"
        requestFileSaveDialog.FileName = Environment.MachineName & "." & Environment.UserName & "." & Today.ToUniversalTime.ToString("yyyyddMM") & ".request"
        requestFileSaveDialog.Filter = "License Request Files (*.request)|*.request"
        requestFileSaveDialog.FilterIndex = 0
        requestFileSaveDialog.OverwritePrompt = True
        If requestFileSaveDialog.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            Try
                Dim requestFile As StreamWriter = File.CreateText(requestFileSaveDialog.FileName)
                requestFile.Write(txtRequestData.Text)
                requestFile.Close()
                If MsgBox("License Request has been saved. " & vbCr & "Would you like to open windows explorer to the saved file?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Goto Request File?") = MsgBoxResult.Yes Then
                    'Select the directory in explorer...
                    'A quoted filename doesn't work with vista.  Instead just try the /select command.
                    Try
                        Process.Start("explorer.exe", "/select," & requestFileSaveDialog.FileName)
                    Catch cE As Exception
                        MsgBox("Could not open explorer: " & cE.Message, MsgBoxStyle.Information, "Refused.")
                    End Try

                End If
            Catch ex As Exception
                MsgBox("Could not save the file. " & ex.Message, MsgBoxStyle.Exclamation, "Save Request File:")
            End Try
        End If
        requestFileSaveDialog = Nothing
    End Sub


    Private Sub txtLicenseFile_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtLicenseFile.ValueChanged
        'If debugging is attached, then we don't want to trash the specified components from the invocation...
        If Debugger.IsAttached OrElse Debugger.IsAttached Then
            Exit Sub
        End If

        RequestID = String.Empty
        ProductID = String.Empty
        licCount = 0
        LicenseDomainName = String.Empty
        LicenseMachineName = String.Empty

        txtLicenseFile.Appearance.BackColor = CType(Nothing, Color)
        Try
            If File.Exists(txtLicenseFile.Text) Then
                Dim sReader As New FileStream(txtLicenseFile.Text, FileMode.Open)
                Dim licenseData As Byte() = Nothing

                '' Check for xml first.
                If Regex.IsMatch(New StreamReader(sReader).ReadToEnd(), "<licensefile ", RegexOptions.IgnoreCase Or RegexOptions.Multiline) Then
                    sReader.Seek(0, SeekOrigin.Begin)
                    Dim xmlLicense As XmlReader = XmlReader.Create(sReader)

                    Do Until xmlLicense.LocalName = "licensedata"
                        xmlLicense.Read()
                        If xmlLicense.LocalName = "licensedata" Then
                            'found the element.
                            licenseData = Convert.FromBase64String(xmlLicense.ReadElementContentAsString())
                            Exit Do
                        End If
                    Loop
                    xmlLicense = Nothing
                Else

                    'Else do the old way. Just a zipped data files.
                    sReader.Seek(0, SeekOrigin.Begin)
                    licenseData = New BinaryReader(sReader).ReadBytes(CType(sReader.Length, Integer))

                End If

                ''setting the buffersize to the required value
                Dim uncompressedData As Byte() = CommonClasses.Compression.SevenZipHelper.Decompress(licenseData)

                Dim licData As String = System.Text.Encoding.Unicode.GetString(uncompressedData)

                uncompressedData = New Byte() {}
                licenseData = New Byte() {}
                sReader.Close()

                Dim licenseDetails() As String = licData.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)

                RequestID = licenseDetails(0)
                ProductID = licenseDetails(1)
                AppDomain.CurrentDomain.SetData("CurrentKey", licenseDetails(2))
                Dim licenseUntil As DateTime = (DateTime.FromFileTimeUtc(Int64.Parse(licenseDetails(4))))
                txtLicenseCount.Text = "Suite:" & licenseDetails(3)
                licCount = Int32.Parse(licenseDetails(3))
                If Today > licenseUntil Then
                    '' # Check to see if the license is valid.
                    btnInstallLicense.Text = "License File Has Expired.  Cannot Install"
                    licCount = 0
                    btnInstallLicense.Enabled = False
                    txtLicenseFile.Appearance.BackColor = Color.FromArgb(100, 255, 0, 0)
                End If


                txtLicenseCompanyName.Text = licenseDetails(5)
                txtLicenseFirstName.Text = licenseDetails(6)
                txtLicenseLastName.Text = licenseDetails(7)
                txtLicenseEmail.Text = licenseDetails(8)
                txtLicensePhone.Text = licenseDetails(9)
                LicenseMachineName = licenseDetails(10)
                LicenseDomainName = licenseDetails(11)

                ''older versions don't have the component.
                If licenseDetails.GetUpperBound(0) > 11 Then
                    Dim licComponents As New ЛИСЭНСЬ.Components(licenseDetails(12), licenseDetails(13), licenseDetails(15), licenseDetails(14))
                    For Each tmp As ЛИСЭНСЬ.Components.ComponentLicense In licComponents
                        txtLicenseCount.Text &= "  " & tmp.Name & IIf(tmp.IsEval, "(Eval)", "") & ":" & IIf(tmp.IsUnlimited, "Unlimited", tmp.MeterCount)
                    Next
                    ''have to send through the components here...
                    AppDomain.CurrentDomain.SetData("NewComponents", licComponents)
                End If

                licenseDetails = New String() {}
                btnInstallLicense.Enabled = Not (Today > licenseUntil)
            Else
                txtLicenseCount.Text = String.Empty
                txtLicenseCompanyName.Text = String.Empty
                txtLicenseFirstName.Text = String.Empty
                txtLicenseLastName.Text = String.Empty
                txtLicenseEmail.Text = String.Empty
                txtLicensePhone.Text = String.Empty
                btnInstallLicense.Enabled = False
            End If
        Catch ex As Exception
            txtLicenseCount.Text = String.Empty
            txtLicenseCompanyName.Text = String.Empty
            txtLicenseFirstName.Text = String.Empty
            txtLicenseLastName.Text = String.Empty
            txtLicenseEmail.Text = String.Empty
            txtLicensePhone.Text = String.Empty
            btnInstallLicense.Enabled = False
        End Try
    End Sub


    Private Sub linkCopyRequest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles linkCopyRequest.Click
        Try
            Clipboard.SetText(txtRequestData.Text, TextDataFormat.Text)
        Catch ex As Exception
            MsgBox("A problem occurred copying the data to the clipboard.  You may have to copy the data yourself by using CTRL+C after highlighting the text above.", MsgBoxStyle.Information)
        End Try
    End Sub


    Private Sub txtRequesterInfoTexts_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtFirstName.KeyUp, txtLastName.KeyUp, txtCompanyName.KeyUp, txtEmailAddress.KeyUp, txtPhoneNumber.KeyUp, txtMachineID.KeyUp
        If e.KeyCode = Keys.Enter Then
            btnGenerateRequest.PerformClick()
        End If
    End Sub
End Class
End Namespace
