' Installs a license key on this workstation, shows the installed license, and creates or cancels
' a transfer request file. Each action reads and writes named variables through licComponents:
' TS_KEYDATA_01 to 06 hold the count and contact details, TS_KEYDATA_99 holds a list of installed
' request IDs, and TS_KEYDATA_33 records a pending transfer. An install reads the validated key
' and the new components from AppDomain data, which must be stored there before the install button
' is clicked. Component counts are merged into licComponents and then saved. The license view tab
' reads the same variables back whenever it becomes visible.
Option Strict Off
Option Explicit On

Imports System.Text
Imports System.IO
Imports Ellerix.CommonClasses.Compression
Imports ЛИСЭНСЬ
Imports Ellerix.MMMCommon.EnumAndConstant

Namespace Ellerix.Licensing.MMMLicenseWizard
    Partial Public Class MainForm
        Inherits System.Windows.Forms.Form

#Region "Private Variables"
#End Region

#Region "Controls"
#End Region

#Region "Install License"

        ''' <summary>
        ''' Two paths: if TS_KEYDATA_99 already lists request IDs, the new count is added to the
        ''' stored count; otherwise this is a first install, and the count and contact details are
        ''' written fresh. Every failure selects the import-failed tab with a message instead of
        ''' throwing.
        ''' </summary>
        Private Sub btnInstallLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstallLicense.Click
            'CODE SHOULD NEVER INSTALL THE SAME KEY TWICE FROM THE SAME WORKSTATION

            Dim lastKey As String
            Dim currentCount As Integer

            ' All six entry fields must be filled; otherwise the click does nothing and shows no
            ' message.
            If txtLicenseFirstName.TextLength = 0 OrElse txtLicenseLastName.TextLength = 0 OrElse txtLicenseCompanyName.TextLength = 0 OrElse txtLicenseEmail.TextLength = 0 OrElse txtLicensePhone.TextLength = 0 OrElse txtLicenseCount.TextLength = 0 Then
                Exit Sub
            End If

            ' TS_KEYDATA_99 holds installed request IDs, each ending in a semicolon, e.g.
            ' "A1;B2;"; searching for "B2;" finds B2 and rejects the key.
            lastKey = licComponents.GetVar("TS_KEYDATA_99")
            If Not String.IsNullOrEmpty(lastKey) Then
                '  - checks if this workstation has already installed this key
                If lastKey.IndexOf(RequestID & ";") >= 0 Then
                    grpImportFailed.GroupTitle = "Install Failed!"
                    lblImportFailedMessage.Text = "This license key has already been installed and cannot be installed again.  If you need more licenses please contact " & ContactEmail(My.Application.IsOem) & "."
                    Me.tabMain.SelectedTab = Me.tabpageImportFailed.Tab
                    Exit Sub
                End If

                ' An earlier install must also have left TS_CURRENT_KEY set; if it is empty, the
                ' install stops with the generic failure message.
                If Not String.IsNullOrEmpty(licComponents.GetVar("TS_CURRENT_KEY")) Then
                    Try
                        licComponents.SetVar("TS_CURRENT_KEY", CStr(AppDomain.CurrentDomain.GetData("CurrentKey"))) 'reset the key if validated

                        ' TS_KEYDATA_99 is read again after the key is reset, and the install
                        ' proceeds only if it still equals the value read before.
                        If lastKey = licComponents.GetVar("TS_KEYDATA_99") Then
                            ' The stored seat count must parse as an integer; if it does not, the
                            ' install stops with the "current license count" message.
                            If Integer.TryParse(licComponents.GetVar("TS_KEYDATA_01"), currentCount) Then
                                ' Seats accumulate: a stored count of 10 plus a licCount of 5
                                ' stores 15.
                                licComponents.SetVar("TS_KEYDATA_01", CStr(licCount + currentCount))
                                licComponents.SetVar("TS_KEYDATA_02", txtLicenseCompanyName.Text)
                                licComponents.SetVar("TS_KEYDATA_03", txtLicenseFirstName.Text)
                                licComponents.SetVar("TS_KEYDATA_04", txtLicenseLastName.Text)
                                licComponents.SetVar("TS_KEYDATA_05", txtLicenseEmail.Text)
                                licComponents.SetVar("TS_KEYDATA_06", txtLicensePhone.Text)
                                ' Appends this request so the duplicate check rejects it later,
                                ' e.g. "A1;" becomes "A1;B2;".
                                licComponents.SetVar("TS_KEYDATA_99", lastKey & RequestID & ";")

                                ' Reloads the components so the Count check and the merge below
                                ' work on the stored values.
                                Me.licComponents.Load()

                                '' * * *  ADDS LICENSE COMPONENTS TO REGISTRY

                                If Me.licComponents.Count > 0 Then '  Count = 0 if this is the initial load of data into registry
                                    ' The components to merge are taken from AppDomain data; if
                                    ' they are missing or the cast fails, a fixed two-component
                                    ' default set is used instead.
                                    Dim ncToAdd As Components
                                    Try
                                        ncToAdd = CType(AppDomain.CurrentDomain.GetData("NewComponents"), Components)
                                        If ncToAdd Is Nothing Then

                                            ncToAdd = New Components("MMM|PFMM", "0|0", "True|True", "False|False")
                                        End If
                                    Catch ex As Exception
                                        ncToAdd = New Components("MMM|PFMM", "0|0", "True|True", "False|False")
                                    End Try
                                    For Each nc As Components.ComponentLicense In ncToAdd
                                        ' A component name may carry an operation after "•", e.g.
                                        ' "MMM•SUBTRACT"; compName(0) is the bare name used for
                                        ' lookup.
                                        Dim compName() As String = nc.Name.Split("•")


                                        Dim CompSuffix As String

                                        ' A name without "•" defaults to ADD; a suffix other than
                                        ' ADD, SUBTRACT or SET leaves an existing count unchanged.
                                        If nc.Name.Contains("•") Then CompSuffix = CStr(nc.Name.Split("•")(1)) Else CompSuffix = "ADD"

                                        ' For a component already present, the eval and unlimited
                                        ' flags are always overwritten, whatever the suffix.
                                        If Me.licComponents.ComponentExists(CStr(compName(0))) Then

                                            Dim clc As Components.ComponentLicense = Me.licComponents(CStr(compName(0)))
                                            clc.IsEval = nc.IsEval
                                            clc.IsUnlimited = nc.IsUnlimited

                                            ' The comparison uses the full name, suffix included,
                                            ' so only an entry named exactly "PFMM" with
                                            ' MeterCount above 20150000 replaces the count. Every
                                            ' other entry is adjusted by its suffix, e.g. stored 5
                                            ' with "MMM•SUBTRACT" 2 gives 3.
                                            If Not CStr(nc.Name) = "PFMM" OrElse Not nc.MeterCount > 20150000 Then

                                                If CompSuffix = "ADD" OrElse String.IsNullOrEmpty(CompSuffix) Then
                                                    clc.MeterCount += nc.MeterCount
                                                ElseIf CompSuffix = "SUBTRACT" Then
                                                    clc.MeterCount -= nc.MeterCount
                                                ElseIf CompSuffix = "SET" Then
                                                    clc.MeterCount = nc.MeterCount
                                                End If

                                            Else
                                                clc.MeterCount = nc.MeterCount
                                            End If

                                        Else
                                            ' A new component is added under its bare name, with
                                            ' the suffix removed.
                                            nc.Name = CStr(compName(0))
                                            Me.licComponents.Add(nc)
                                        End If
                                    Next
                                    ' Merged changes exist only in memory until this call saves
                                    ' them.
                                    Me.licComponents.SaveChanges()
                                End If

                                ''-------------------------------

                                lblInstalledSuccessfully.Show()

                                Me.tabMain.SelectedTab = Me.tabpageLicenseView.Tab
                            Else
                                grpImportFailed.GroupTitle = "Install Failed!"
                                lblImportFailedMessage.Text = "There is a problem with the license information on this workstation.  Could not obtain the current license count.  Please contact " & ContactEmail(My.Application.IsOem) & " for assistance"
                                Me.tabMain.SelectedTab = Me.tabpageImportFailed.Tab
                                Exit Sub
                            End If
                        Else
                            grpImportFailed.GroupTitle = "Install Failed!"
                            lblImportFailedMessage.Text = "There is a problem with this license or with this installation.  Please contact " & ContactEmail(My.Application.IsOem) & " for further assistance."
                            Me.tabMain.SelectedTab = Me.tabpageImportFailed.Tab
                        End If
                    Catch ex As Exception
                        grpImportFailed.GroupTitle = "Install Failed!"
                        lblImportFailedMessage.Text = "Could not install the license key.  The most likely cause is that this license key is for use with a different workstation.  License keys can only be installed on the workstation that generated the request.  This license key was generated from a request by a computer named: " & Me.LicenseMachineName & " in the " & Me.LicenseDomainName & " domain."
                        Me.tabMain.SelectedTab = Me.tabpageImportFailed.Tab
                    End Try
                Else
                    grpImportFailed.GroupTitle = "Install Failed!"
                    lblImportFailedMessage.Text = "There is a problem with this license or with this installation.  Please contact " & ContactEmail(My.Application.IsOem) & " for further assistance."
                    Me.tabMain.SelectedTab = Me.tabpageImportFailed.Tab
                    Exit Sub
                End If

            Else

                ' First install: there is no request list yet, so the count is set rather than
                ' added.
                Dim lastRequestID As String = licComponents.GetVar("TS_CURRENT_KEY")

                Try
                    licComponents.SetVar("TS_CURRENT_KEY", CStr(AppDomain.CurrentDomain.GetData("CurrentKey"))) 'reset the key if validated

                    licComponents.SetVar("TS_KEYDATA_77", lastRequestID) 'preserve the previous request id just in case

                    licComponents.SetVar("TS_KEYDATA_01", Me.licCount.ToString)
                    licComponents.SetVar("TS_KEYDATA_02", txtLicenseCompanyName.Text)
                    licComponents.SetVar("TS_KEYDATA_03", txtLicenseFirstName.Text)
                    licComponents.SetVar("TS_KEYDATA_04", txtLicenseLastName.Text)
                    licComponents.SetVar("TS_KEYDATA_05", txtLicenseEmail.Text)
                    licComponents.SetVar("TS_KEYDATA_06", txtLicensePhone.Text)
                    ' Starts the installed-request list with this request alone.
                    licComponents.SetVar("TS_KEYDATA_99", RequestID & ";")

                    ' No Load is called on this path, so Count reflects whatever licComponents
                    ' already held. When it is zero, the component lists are written directly as
                    ' four pipe-separated variables, one entry per component.
                    If licComponents.Count = 0 Then
                        licComponents.SetVar("TS_KEYDATA_20", "PFMM|MMM")
                        licComponents.SetVar("TS_KEYDATA_21", "0|0")
                        licComponents.SetVar("TS_KEYDATA_22", "True|True")
                        licComponents.SetVar("TS_KEYDATA_23", "False|False")
                    Else

                        '' * * *  ADDS LICENSE COMPONENTS TO REGISTRY

                        Dim ncToAdd As Components
                        ' Same merge as the path above: AppDomain components, or the fixed default
                        ' set if they are missing or of the wrong type.
                        Try
                            ncToAdd = CType(AppDomain.CurrentDomain.GetData("NewComponents"), Components)
                            If ncToAdd Is Nothing Then
                                ncToAdd = New Components("MMM|PFMM", "0|0", "True|True", "False|False")
                            End If
                        Catch ex As Exception
                            ncToAdd = New Components("MMM|PFMM", "0|0", "True|True", "False|False")
                        End Try

                        For Each nc As Components.ComponentLicense In ncToAdd
                            Dim compName() As String = nc.Name.Split("•")


                            Dim CompSuffix As String

                            ' The suffix rules match the path above: no "•" means ADD, and an
                            ' unknown suffix leaves an existing count unchanged.
                            If nc.Name.Contains("•") Then CompSuffix = CStr(nc.Name.Split("•")(1)) Else CompSuffix = "ADD"

                            If Me.licComponents.ComponentExists(CStr(compName(0))) Then

                                Dim clc As Components.ComponentLicense = Me.licComponents(CStr(compName(0)))
                                clc.IsEval = nc.IsEval
                                clc.IsUnlimited = nc.IsUnlimited

                                ' Again, only an unsuffixed "PFMM" entry above 20150000 replaces
                                ' the count instead of adjusting it.
                                If Not CStr(nc.Name) = "PFMM" OrElse Not nc.MeterCount > 20150000 Then

                                    If CompSuffix = "ADD" OrElse String.IsNullOrEmpty(CompSuffix) Then
                                        clc.MeterCount += nc.MeterCount
                                    ElseIf CompSuffix = "SUBTRACT" Then
                                        clc.MeterCount -= nc.MeterCount
                                    ElseIf CompSuffix = "SET" Then
                                        clc.MeterCount = nc.MeterCount
                                    End If

                                Else
                                    clc.MeterCount = nc.MeterCount
                                End If

                            Else
                                nc.Name = CStr(compName(0))
                                Me.licComponents.Add(nc)
                            End If
                        Next
                        ' Saves the merged components; the variables set above are written through
                        ' SetVar separately.
                        Me.licComponents.SaveChanges()

                        ''-------------------------------

                    End If

                    lblInstalledSuccessfully.Show()

                    Me.tabMain.SelectedTab = Me.tabpageLicenseView.Tab
                Catch ex As Exception
                    grpImportFailed.GroupTitle = "Install Failed!"
                    lblImportFailedMessage.Text = "This license key could not be applied.  It may have already been installed and cannot be installed again or may not be valid for this workstation.  License keys can only be installed on the workstation that generated the request.  This license key was generated from a request by a computer named: " & Me.LicenseMachineName & " in the " & Me.LicenseDomainName & " domain.  If you need more licenses please contact " & ContactEmail(My.Application.IsOem) & "."
                    Me.tabMain.SelectedTab = Me.tabpageImportFailed.Tab
                End Try
            End If
        End Sub

#Region "Track Current Key"

        ''' <summary>
        ''' Runs on every change of visibility, but only fills the view when the tab is shown and
        ''' the form has finished initializing.
        ''' </summary>
        Private Sub tabpageLicenseView_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabpageLicenseView.VisibleChanged
            If Me.tabpageLicenseView.Visible And Not Me.initializing Then
                Me.txtViewLicenseQuantity.Text = "Suite:" & licComponents.GetVar("TS_KEYDATA_01") 'Seats Available
                If String.IsNullOrEmpty(Me.txtViewLicenseQuantity.Text) Then
                    licComponents.SetVar("TS_KEYDATA_01", 0)
                    licComponents.SetVar("TS_KEYDATA_02", "NOT LICENSED")
                    licComponents.SetVar("TS_KEYDATA_03", "NOT LICENSED")
                    licComponents.SetVar("TS_KEYDATA_04", "NOT LICENSED")
                    licComponents.SetVar("TS_KEYDATA_05", "NOT LICENSED")
                    licComponents.SetVar("TS_KEYDATA_06", "NOT LICENSED")
                End If

                Me.txtViewCompanyName.Text = licComponents.GetVar("TS_KEYDATA_02") 'Company Name
                Me.txtViewFirstName.Text = licComponents.GetVar("TS_KEYDATA_03") 'First Name
                Me.txtViewLastName.Text = licComponents.GetVar("TS_KEYDATA_04") 'Last Name
                Me.txtViewEmail.Text = licComponents.GetVar("TS_KEYDATA_05") 'Email Address
                Me.txtViewPhone.Text = licComponents.GetVar("TS_KEYDATA_06") 'Phone Number

                ' Without stored component lists, only the suite count and contact fields are
                ' shown.
                If String.IsNullOrEmpty(licComponents.GetVar("TS_KEYDATA_20")) Then
                    Return
                End If

                Me.licComponents.Load()

                For Each nc As Components.ComponentLicense In Me.licComponents
                    'licenseView lists specific licenses by component
                    With Me.txtViewLicenseQuantity
                        ' Each component adds text such as "  MMM(Eval):Unlimited  " or "  PFMM:12
                        ' " after the suite count.
                        .Text &= "  " & nc.Name & IIf(nc.IsEval, "(Eval)", "") & ":" & IIf(nc.IsUnlimited, "Unlimited", nc.MeterCount) & "  "
                    End With
                Next
            End If
        End Sub

#End Region

#End Region

#Region "Generate Transfer Request"

        ''' <summary>
        ''' Suggests a default file name of the form machine.yyyyMMdd.psltr, with the month and day
        ''' padded to two digits; on Cancel the text box is left unchanged.
        ''' </summary>
        Private Sub txtTransferRequestFile_EditorButtonClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs) Handles txtTransferRequestFile.EditorButtonClick
            With SFD
                .Title = "Select a location and filename for the transfer request file..."
                .Filter = LicensexferFileTypeFilter(My.Application.IsOem)
                .FilterIndex = 1
                .AddExtension = True
                .FileName = Environment.MachineName & "." & Today.Year & Today.Month.ToString("D2") & Today.Day.ToString("D2") & ".psltr"
                If .ShowDialog <> System.Windows.Forms.DialogResult.Cancel Then
                    Me.txtTransferRequestFile.Text = .FileName
                End If
            End With
        End Sub

        Private Sub txtTransferRequestFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTransferRequestFile.TextChanged
            ' Generating a request needs a non-empty target path.
            Me.btnGenerateTransfreRequest.Enabled = (Me.txtTransferRequestFile.TextLength <> 0)
        End Sub

        Private Sub btnGenerateTransfreRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerateTransfreRequest.Click

            Dim keyText As New StringBuilder()

            ' The header carries today's date at midnight as a UTC file time in 16 hex digits.
            keyText.AppendLine("LICENSE.TRANSFER.REQUEST:" & Today.ToFileTimeUtc.ToString("X16"))

            keyText.AppendLine("Product ID = " & licComponents.GetVar("TS_KEYDATA_00"))
            keyText.AppendLine("First Name = " & licComponents.GetVar("TS_KEYDATA_03"))
            keyText.AppendLine("Last Name = " & licComponents.GetVar("TS_KEYDATA_04"))
            keyText.AppendLine("Company Name = " & licComponents.GetVar("TS_KEYDATA_02"))
            keyText.AppendLine("Email Address = " & licComponents.GetVar("TS_KEYDATA_05"))
            keyText.AppendLine("Phone Number = " & licComponents.GetVar("TS_KEYDATA_06"))

            keyText.AppendLine("Machine ID = " & licComponents.GetVar("TS_MACID"))
            keyText.AppendLine("Machine Name = " & Environment.MachineName)
            keyText.AppendLine("Domain Name = " & Environment.UserDomainName)
            keyText.AppendLine("User Name = " & Environment.UserName)

            ' Each request gets a fresh 8-hex-digit ID, taken from the hash code of a new GUID's
            ' text.
            keyText.AppendLine("RequestID = " & Guid.NewGuid.ToString.GetHashCode.ToString("X8"))

            ' The payload is UTF-16 text, so the byte length is twice the character count.
            Dim unicodeKeyText = Encoding.Unicode.GetBytes(keyText.ToString)

            'Build a byte array in the correct order from the left to right
            Dim compressedKey = CType(Array.CreateInstance(GetType(Byte), unicodeKeyText.Length + 4), Byte())
            ' The buffer is a 4-byte length prefix in the machine's byte order, followed by the
            ' text. A 100-character request gives 200 bytes of text, so the buffer is 204 bytes
            ' with a prefix of 200.
            Buffer.BlockCopy(BitConverter.GetBytes(unicodeKeyText.Length), 0, compressedKey, 0, 4)
            Buffer.BlockCopy(unicodeKeyText, 0, compressedKey, 4, unicodeKeyText.Length)

            ' The builder is reused to hold the compressed payload as Base64 text.
            keyText.Length = 0
            keyText.Append(Convert.ToBase64String(SevenZipHelper.Compress(compressedKey)))

            ' FileMode.Create overwrites any existing file at the chosen path.
            Dim swr As New StreamWriter(New FileStream(Me.txtTransferRequestFile.Text, FileMode.Create))
            swr.Write(keyText.ToString)
            swr.Close() 'close the stream
            ' Marks a transfer as pending; the cancel button below clears this value.
            licComponents.SetVar("TS_KEYDATA_33", "Transfer Request generated " & Today.ToLongDateString & " by User: " & Environment.UserName)

            MsgBox("The License Transfer Request has been created.  You should copy or email this request file to the workstation that has licenses to be exported.", CType(MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MsgBoxStyle), "Transfer Request:")

            Me.btnReturn.PerformClick()
        End Sub

        Private Sub btnCancelPendingRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelPendingRequest.Click

            ' VB strings have no escape sequences, so the literal "\n" markers are replaced with
            ' carriage returns before the message is shown.
            If MsgBox("Are you sure you wish to cancel the pending transfer?\n\nIf licenses have already been exported from another workstation using this workstation's transfer request, the exported licenses will be orphaned.\n\nContinue to cancel?".Replace("\n", vbCr), CType(MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle), "Confirm Cancel:") = MsgBoxResult.Yes Then
                ' Canceling only clears the pending marker; the request file already written is
                ' left as it is.
                licComponents.SetVar("TS_KEYDATA_33", "")
                MsgBox("The transfer has been canceled.", CType(MsgBoxStyle.Information + MsgBoxStyle.OkOnly, MsgBoxStyle), "Canceled")
                Me.btnReturn.PerformClick()
            End If
        End Sub

        ''' <summary>
        ''' The cancel notice is shown only while the pointer is over the button and is hidden again
        ''' when it leaves.
        ''' </summary>
        Private Sub btnCancelPendingRequest_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelPendingRequest.MouseEnter
            lblCancelTransferNotice.Show()
            lblCancelTransferNotice.BringToFront()
        End Sub

        Private Sub btnCancelPendingRequest_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelPendingRequest.MouseLeave
            lblCancelTransferNotice.Hide()
        End Sub

#End Region

    End Class
End Namespace
