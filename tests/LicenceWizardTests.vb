Imports System.IO
Imports System.Reflection
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports Ellerix.CommonClasses.Compression
Imports Ellerix.Licensing.MMMLicenseWizard
Imports Xunit

' The licence wizard's jobs, driven through MainForm's own handlers on an STA thread (under Xvfb),
' against the licence server stand-in (which refuses) and the cloud service stand-in. They run
' alone: Windows Forms on Mono keeps some state for the whole process.
<Collection("Licence wizard")>
Public Class LicenceWizardTests
    Implements IClassFixture(Of LicenceWizardTests.CloudService)

    <CollectionDefinition("Licence wizard", DisableParallelization:=True)>
    Public Class Serial
    End Class

    ''' <summary>Runs stubs/CloudService from the output folder for the tests of this class.</summary>
    Public Class CloudService
        Implements IDisposable
        Private ReadOnly _service As Process = Process.Start(New ProcessStartInfo(Path.Combine(AppContext.BaseDirectory, "CloudService.exe")) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Public Sub New()
            _service.BeginOutputReadLine()
            Threading.Thread.Sleep(1500)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not _service.HasExited Then _service.Kill()
        End Sub
    End Class

    ''' <summary>A shown wizard whose message boxes are answered as they open (their texts kept in Messages).</summary>
    Private Class Wizard
        Public Main As MainForm
        Public ReadOnly Messages As New List(Of String)
        ''' <summary>The path typed into the next file dialog.</summary>
        Public FileAnswer As String
        ''' <summary>What to do with another dialog the wizard opens (it is then closed).</summary>
        Public OnDialog As Action(Of Form)
        Private ReadOnly _seen As New HashSet(Of Form)

        Public Sub Answer()
            For Each open As Form In Application.OpenForms.Cast(Of Form).ToArray
                If open Is Main OrElse open.InvokeRequired OrElse _seen.Contains(open) Then Continue For
                If open.GetType.Name = "MessageBoxForm" Then
                    Messages.Add(CStr(open.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(open)))
                    open.Close()
                ElseIf open.GetType.Name = "DialogForm" Then
                    Dim dialog = open.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(open)
                    DirectCast(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), ComboBox).Text = FileAnswer
                    DirectCast(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Button).PerformClick()
                ElseIf OnDialog IsNot Nothing Then
                    _seen.Add(open)
                    open.BeginInvoke(Sub()
                                         OnDialog(open)
                                         open.Close()
                                     End Sub)
                End If
            Next
        End Sub

        Public Function Item(ByVal name As String) As Object
            Return Member(Main, name)
        End Function

        ''' <summary>Calls a handler of the form as its control does.</summary>
        Public Sub Raise(ByVal handler As String, Optional ByVal e As EventArgs = Nothing)
            GetType(MainForm).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, {Nothing, If(e, EventArgs.Empty)})
            Pump(0.3)
        End Sub

        Public Sub Choose(ByVal task As String)
            Raise("taskpanelLicensing_ItemClicked", New PureComponents.EntrySet.Controls.ItemClickEventArgs(Item(task)))
        End Sub

        Public Function Text(ByVal control As String) As String
            Return DirectCast(Item(control), Control).Text
        End Function

        Public Sub SetText(ByVal control As String, ByVal value As String)
            DirectCast(Item(control), Control).Text = value
            Pump(0.5)
        End Sub

        Public ReadOnly Property Page As String
            Get
                Return DirectCast(Item("tabMain"), TabControl).SelectedTab.Name
            End Get
        End Property

        Public Sub Pump(ByVal seconds As Double, Optional ByVal until As Func(Of Boolean) = Nothing)
            Dim ends = Now.AddSeconds(seconds)
            Do While Now < ends AndAlso (until Is Nothing OrElse Not until())
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
        End Sub
    End Class

    ''' <summary>A control or field of a form, by name (the designer's fields are Friend).</summary>
    Private Shared Function Member(ByVal form As Form, ByVal name As String) As Object
        Dim p = form.GetType.GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        If p IsNot Nothing Then Return p.GetValue(form)
        Return form.GetType.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    ''' <summary>Opens the wizard on an STA thread, waits for the cloud to be ready, then runs the job.</summary>
    Private Shared Sub WithWizard(ByVal job As Action(Of Wizard))
        ' Mono posts every WindowsFormsSynchronizationContext completion to the thread that first
        ' made one. It is made here on the test thread, which pumps in the other window tests, not
        ' on the wizard's thread, which ends.
        Dim onTestThread As New WindowsFormsSynchronizationContext
        Dim failure As Exception = Nothing
        Dim thread As New Threading.Thread(
            Sub()
                Try
                    Dim wizard As New Wizard With {.Main = New MainForm}
                    ' Mono hands Windows Forms completions to the first UI thread of the process, so the
                    ' cloud's answers come on the thread pool here.
                    Threading.SynchronizationContext.SetSynchronizationContext(New Threading.SynchronizationContext)
                    Using answering As New Timer With {.Interval = 100}
                        AddHandler answering.Tick, Sub() wizard.Answer()
                        answering.Start()
                        wizard.Main.Show()
                        wizard.Pump(10, Function() CBool(wizard.Item("_CloudReady")))
                        Assert.True(CBool(wizard.Item("_CloudReady")), "the cloud stand-in did not answer ServiceReady")
                        job(wizard)
                    End Using
                    wizard.Main.Close()
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.ToString, failure)
    End Sub

    Private Shared Function Folder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "licwiz-" & Guid.NewGuid.ToString("N"))).FullName
    End Function

    ''' <summary>A licence file as the wizard reads it: compressed UTF-16 lines, raw or inside licensefile XML.</summary>
    Private Shared Function LicenceFile(ByVal folder As String, ByVal expires As Date, ByVal asXml As Boolean) As String
        Dim lines = String.Join(vbCrLf, {"1A2B3C4D", "MMM50", "not-a-key", "25", expires.ToFileTimeUtc.ToString, "Contoso", "Ann", "Smith", "ann@contoso.example", "555-0100", "HOST1", "CONTOSO", "MMM", "10", "False", "False"})
        Dim data = SevenZipHelper.Compress(Encoding.Unicode.GetBytes(lines))
        Dim file = Path.Combine(folder, If(asXml, "xml.lic", "raw.lic"))
        If asXml Then
            IO.File.WriteAllText(file, "<licensefile version=""1""><licensedata>" & Convert.ToBase64String(data) & "</licensedata></licensefile>")
        Else
            IO.File.WriteAllBytes(file, data)
        End If
        Return file
    End Function

    Private Shared Sub FillRequester(ByVal wizard As Wizard)
        wizard.Choose("taskRequest")
        For Each field In {"txtFirstName", "txtLastName", "txtCompanyName", "txtEmailAddress", "txtPhoneNumber"}
            wizard.SetText(field, field.Substring(3) & "-x")
        Next
        wizard.SetText("txtEmailAddress", "requester@contoso.example")
    End Sub

    <Fact>
    Public Sub LicenceRequestIsGeneratedFromTheRequesterFieldsAndCopied()
        WithWizard(
            Sub(wizard)
                FillRequester(wizard)
                wizard.SetText("txtPhoneNumber", "")
                wizard.Raise("btnGenerateRequest_Click")
                Assert.Equal("tabpageRequesterInformation", wizard.Page)
                Assert.Equal(Color.Red, DirectCast(wizard.Item("txtPhoneNumber"), Infragistics.Win.UltraWinEditors.UltraTextEditor).Appearance.BorderColor)

                wizard.SetText("txtPhoneNumber", "555-0199")
                wizard.Raise("btnGenerateRequest_Click")
                Assert.Equal("tabpageSendRequest", wizard.Page)
                Dim request = wizard.Text("txtRequestData")
                Assert.All(request.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries), Sub(line) Assert.True(line.Length <= 38))
                Dim merged = SevenZipHelper.Decompress(Convert.FromBase64String(request))
                Dim text = Encoding.Unicode.GetString(merged, 4, BitConverter.ToInt32(merged, 0))
                Assert.Contains("Company Name = CompanyName-x" & Environment.NewLine, text)
                Assert.Contains("Phone Number = 555-0199" & Environment.NewLine, text)

                wizard.Raise("linkCopyRequest_Click")
                Assert.Equal(request, Clipboard.GetText())
            End Sub)
    End Sub

    <Fact>
    Public Sub LicenceRequestIsSavedAndSentThroughTheCloud()
        Dim saved = Path.Combine(Folder(), "host.request")
        Dim mail = Path.Combine(AppContext.BaseDirectory, "mail")
        Dim before = If(Directory.Exists(mail), Directory.GetFiles(mail, "*.eml").Length, 0)
        WithWizard(
            Sub(wizard)
                FillRequester(wizard)
                wizard.Raise("btnGenerateRequest_Click")
                Dim request = wizard.Text("txtRequestData")

                wizard.FileAnswer = saved
                wizard.Raise("linkGenerateEmail_Click")
                Assert.Equal(request, File.ReadAllText(saved))

                wizard.Raise("SendViaClound_Click")
                Assert.StartsWith("Your message was sent successfully", wizard.Messages.Last)
                Dim sent = New DirectoryInfo(mail).GetFiles("*.eml").OrderBy(Function(f) f.LastWriteTimeUtc).Last
                Assert.Equal(before + 1, Directory.GetFiles(mail, "*.eml").Length)
                Dim headers = File.ReadAllText(sent.FullName)
                Assert.Contains("To: licensing@vendor.example" & vbCrLf, headers)
                Assert.Contains("Cc: Sales@vendor.example, requester@contoso.example" & vbCrLf, headers)
                Assert.Contains("Subject: New License Request for CompanyName-x" & vbCrLf, headers)
                Dim attachment = Directory.GetFiles(mail, Path.GetFileNameWithoutExtension(sent.Name) & "-*.request").Single
                Assert.Equal(request, File.ReadAllText(attachment))
            End Sub)
    End Sub

    <Fact>
    Public Sub LicenceFileIsReadAndShownButExpiredOneAndInstallAreRefused()
        Dim files = Folder()
        WithWizard(
            Sub(wizard)
                wizard.Choose("taskInstallLicense")
                wizard.SetText("txtLicenseFile", LicenceFile(files, Today.AddDays(-1), asXml:=True))
                Assert.Equal("Contoso", wizard.Text("txtLicenseCompanyName"))
                Assert.Equal("License File Has Expired.  Cannot Install", wizard.Text("btnInstallLicense"))
                Assert.False(DirectCast(wizard.Item("btnInstallLicense"), Control).Enabled)
                Assert.Equal(Color.FromArgb(255, 155, 155), DirectCast(wizard.Item("txtLicenseFile"), Control).BackColor)

                wizard.SetText("txtLicenseFile", LicenceFile(files, Today.AddYears(1), asXml:=False))
                Assert.Equal("Suite:25  MMM:10", wizard.Text("txtLicenseCount"))
                Assert.Equal("ann@contoso.example", wizard.Text("txtLicenseEmail"))
                Assert.True(DirectCast(wizard.Item("btnInstallLicense"), Control).Enabled)

                ' The store (pslicsrvr) keeps nothing: the view after the install shows no licence.
                wizard.Raise("btnInstallLicense_Click")
                Assert.Equal("tabpageLicenseView", wizard.Page)
                Assert.Equal("Suite:", wizard.Text("txtViewLicenseQuantity"))
                Assert.Equal("", wizard.Text("txtViewCompanyName"))
            End Sub)
    End Sub

    <Fact>
    Public Sub ViewShowsTheUnlicensedState()
        WithWizard(
            Sub(wizard)
                wizard.Choose("taskView")
                Assert.Equal("tabpageLicenseView", wizard.Page)
                Assert.Equal("Suite:", wizard.Text("txtViewLicenseQuantity"))
                Assert.Equal("", wizard.Text("txtViewEmail"))
            End Sub)
    End Sub

    <Fact>
    Public Sub TransferRequestIsWrittenAndExportForItIsRefused()
        Dim request = Path.Combine(Folder(), "host.psltr")
        WithWizard(
            Sub(wizard)
                wizard.Choose("taskImport")
                Assert.Equal("tabpageGenerateTransferRequest", wizard.Page)
                wizard.SetText("txtTransferRequestFile", request)
                wizard.Raise("btnGenerateTransfreRequest_Click")
                Assert.StartsWith("The License Transfer Request has been created.", wizard.Messages.Last)
                Dim data = SevenZipHelper.Decompress(Convert.FromBase64String(File.ReadAllText(request)))
                Dim text = Encoding.Unicode.GetString(data, 4, BitConverter.ToInt32(data, 0))
                Assert.StartsWith("LICENSE.TRANSFER.REQUEST:", text)
                Assert.Contains("Machine Name = " & Environment.MachineName & Environment.NewLine, text)

                ' This workstation holds no licences to export for the request.
                wizard.Choose("taskExport")
                wizard.SetText("txtTransferRequestFileForExport", request)
                wizard.Pump(1)
                Assert.Equal("", wizard.Text("txtAvailableQuantity"))
                Assert.False(DirectCast(wizard.Item("grpAdjustQuantity"), Infragistics.Win.Misc.UltraExpandableGroupBox).Expanded)
            End Sub)
    End Sub

    <Fact>
    Public Sub CloudDialogsEndInTheStoresRefusal()
        Dim mover = Guid.NewGuid.ToString("N") & "@contoso.example"
        Dim lines = String.Join(vbCrLf, {"LICENSE.TRANSFER.EXPORT:20260101", "1A2B3C4D", "MMM50", "not-a-key", "5", ""})
        Dim transfer As WsMigration.LicenseTransfer
        Using cloud As New WsMigration.WSMigration
            Dim saved, specified As Boolean
            cloud.DoSaveLicenseTransfer("YOUR-CLOUD-APP-ID", "MAC-1", "five licences", "secret", Convert.ToBase64String(SevenZipHelper.Compress(Encoding.Unicode.GetBytes(lines))), mover, "HOST1", saved, specified)
            Assert.True(saved)
        End Using
        WithWizard(
            Sub(wizard)
                wizard.OnDialog = Sub(dialog) DirectCast(Member(dialog, "btnExport"), Button).PerformClick()
                wizard.Raise("TaskExportToCloud_Click")
                Assert.Equal("There are no licenses on this workstation to export.", wizard.Messages.Last)

                wizard.OnDialog = Sub(dialog)
                                      DirectCast(Member(dialog, "txtEmail"), TextBox).Text = mover
                                      DirectCast(Member(dialog, "txtPassword"), TextBox).Text = "secret"
                                      DirectCast(Member(dialog, "btnCheck"), Button).PerformClick()
                                      DirectCast(Member(dialog, "btnImport"), Button).PerformClick()
                                  End Sub
                wizard.Raise("TaskImportFromCloud_Click")
                Assert.StartsWith("There are no pending license transfers", wizard.Messages.Last)
            End Sub)
        Using cloud As New WsMigration.WSMigration
            transfer = cloud.CheckForPendingLicenseRequest("YOUR-CLOUD-APP-ID", mover, "secret").Single
            Dim deleted, specified As Boolean
            cloud.DeleteLicenseRequest("YOUR-CLOUD-APP-ID", transfer, deleted, specified)
        End Using
        Assert.Equal("five licences", transfer.Description)
    End Sub

End Class
