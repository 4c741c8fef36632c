Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports AdClean
Imports Ellerix.Classes.ADObjectBrowser
Imports Infragistics.Win.UltraWinTree
Imports Xunit

''' <summary>
''' The contact clean-up wizard (Ellerix.ContactCleanup.exe, 016) driven through its own controls
''' under Xvfb, against a copy of the seed directory whose target forest (TARGET at 127.0.0.2,
''' Exchange 2016 server TGTEX1) gets three mail contacts in OU=Contacts: Fred (member of the
''' group Partners), Gina (hidden from the address lists) and Hank, whose alias is the
''' Administrator's account name. The account picker (001) and its tree (005) are worked as a
''' person would; message boxes are answered Yes and recorded.
''' </summary>
<Collection("Directory")>
Public Class ContactCleanupTests
    Private ReadOnly _work As String
    Private ReadOnly _directoryFile As String
    Private ReadOnly Messages As New List(Of String)
    Private Const Ou As String = ",OU=Contacts,DC=target,DC=example"

    Public Sub New()
        _work = Path.Combine(Path.GetTempPath(), "ellerix-clean-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_work)
        _directoryFile = Path.Combine(_work, "directory.xml")
        Dim doc = XDocument.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "directory.xml"))
        doc.Root.Elements("forest").Last().Add(<object dn=<%= Ou.Substring(1) %> class="organizationalUnit"/>,
            Contact("Fred Foreign", "ffreign"), Contact("Gina Guest", "gguest", <a n="msExchHideFromAddressLists">TRUE</a>), Contact("Hank Admin", "administrator"),
            <object dn=<%= "CN=Partners" & Ou %> class="group" sAMAccountName="partners" displayName="Partners" groupType="8"><a n="member"><%= "CN=Fred Foreign" & Ou %></a></object>)
        doc.Save(_directoryFile)
        Environment.SetEnvironmentVariable("ELLERIX_DIRECTORY", _directoryFile)
    End Sub

    Private Shared Function Contact(name As String, mailAlias As String, ParamArray extra As XElement()) As XElement
        Return <object dn=<%= "CN=" & name & Ou %> class="contact" displayName=<%= name %> mailNickname=<%= mailAlias %>
                   targetAddress=<%= "SMTP:" & mailAlias & "@partner.example" %> legacyExchangeDN=<%= "/o=Target Org/ou=Exchange Administrative Group (FYDIBOHF23SPDLT)/cn=Recipients/cn=" & mailAlias %>>
                   <a n="proxyAddresses"><%= "SMTP:" & mailAlias & "@partner.example" %></a><%= extra %></object>
    End Function

    ''' <summary>An attribute's values of a directory object, as the directory file holds them.</summary>
    Private Function Values(dn As String, name As String) As String()
        Return XDocument.Load(_directoryFile).Descendants("object").Single(Function(o) o.@dn = dn).Elements("a").Where(Function(a) a.@n.Equals(name, StringComparison.OrdinalIgnoreCase)).Select(Function(a) a.Value).ToArray()
    End Function

    ''' <summary>
    ''' Runs action while a timer answers what opens over the wizard: each message box is recorded
    ''' as "caption: text" and answered Yes (or OK); any other new dialog is handed to dialog.
    ''' </summary>
    Private Sub Answering(action As Action, Optional dialog As Action(Of Form) = Nothing)
        Dim handled As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                                           If Not f.Modal OrElse Not handled.Add(f) Then Continue For
                                           If f.GetType.Name = "MessageBoxForm" Then
                                               Messages.Add(f.Text & ": " & CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                               f.DialogResult = DialogResult.Yes
                                           ElseIf dialog IsNot Nothing Then
                                               dialog(f)
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
    End Sub

    ''' <summary>Keeps the wizard's window live until the condition no longer holds.</summary>
    Private Shared Sub WaitWhile(condition As Func(Of Boolean))
        Dim started = Now
        While condition() AndAlso (Now - started).TotalSeconds < 120
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>In a save dialog, types the file name and clicks Save.</summary>
    Private Shared Function SaveAs(file As String) As Action(Of Form)
        Return Sub(f)
                   Dim all = Descendants(f)
                   all.OfType(Of ComboBox).First(Function(c) c.Text.EndsWith(".TAB", StringComparison.OrdinalIgnoreCase) OrElse c.Text.EndsWith(".txt")).Text = file
                   all.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
               End Sub
    End Function

    Private Shared Function Descendants(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Descendants(x)))
    End Function

    Private Sub ClickNext(wiz As FrmAdClean, Optional expectedTab As Integer = -1)
        Answering(Sub() wiz.cmdNext.PerformClick())
        If expectedTab >= 0 Then Assert.Equal(expectedTab.ToString, CStr(wiz.UltraTab1.SelectedTab.Tag))
    End Sub

    ''' <summary>Opens the wizard as its start does and connects it to the target forest.</summary>
    Private Function Connect(password As String) As FrmAdClean
        Dim wiz As New FrmAdClean
        wiz.Show()
        Application.DoEvents()
        ClickNext(wiz, 1)
        wiz.txtTarget_DC.Text = "127.0.0.2"
        wiz.txtTarget_Domain.Text = "TARGET"
        wiz.txtTarget_UserName.Text = "Administrator"
        wiz.txtTarget_password.Text = password
        ClickNext(wiz)
        Return wiz
    End Function

    ''' <summary>
    ''' Adds contacts through the account picker: browses the tree to the OU, filters the list by
    ''' name if a filter is given, selects every row and clicks OK.
    ''' </summary>
    Private Sub Pick(wiz As FrmAdClean, ouName As String, Optional nameFilter As String = "", Optional export As String = Nothing)
        Answering(Sub() wiz.CmdBrowse.PerformClick(),
                  Sub(f)
                      Dim picker = CType(f, frmAccountPicker)
                      picker.btnShowTree.PerformClick()
                      picker.AdTree.TopNode.Nodes.Cast(Of UltraTreeNode).First(Function(n) n.Text = ouName).Selected = True
                      picker.popTree.Close()
                      If nameFilter <> "" Then
                          picker.txtFilter.Text = nameFilter
                          GetType(frmAccountPicker).GetMethod("txtFilter_KeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(picker, {picker.txtFilter, New KeyEventArgs(Keys.Enter)})
                      End If
                      If export IsNot Nothing Then Answering(Sub() picker.btnExport.PerformClick(), SaveAs(export))
                      picker.btnSelectAll.PerformClick()
                      picker.btnOK.PerformClick()
                  End Sub)
    End Sub

    Private Sub Scan(wiz As FrmAdClean)
        Answering(Sub()
                      wiz.CmdScanForIssues.PerformClick()
                      WaitWhile(Function() Not wiz.CmdScanForIssues.Enabled)
                  End Sub)
    End Sub

    ''' <summary>On the options tab, picks OU=Migrated through the container browser.</summary>
    Private Sub ChooseContainer(wiz As FrmAdClean)
        ClickNext(wiz, 4)
        Answering(Sub() wiz.ButBrowseForNewTargetContiner.PerformClick(),
                  Sub(f)
                      Dim browser = CType(f, AdClean.FormBrowseAD)
                      browser.AdBrowser1.treeview2.Nodes(0).Nodes.Cast(Of UltraTreeNode).First(Function(n) n.Text = "Migrated").Selected = True
                      browser.CmdSelect.PerformClick()
                  End Sub)
        Assert.Equal("OU=Migrated,DC=target,DC=example", wiz.txttargetLDAPPAth.Text)
    End Sub

    ''' <summary>Starts the conversion and waits for its end; returns the log it wrote, which it removes.</summary>
    Private Function Convert(wiz As FrmAdClean, Optional whileRunning As Action = Nothing) As String
        Answering(Sub()
                      wiz.cmdNext.PerformClick()
                      If whileRunning IsNot Nothing Then whileRunning()
                      WaitWhile(Function() wiz.cmdNext.Text <> "&Close")
                  End Sub)
        Dim logFile = CStr(GetType(FrmAdClean).GetField("_LogFile", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(wiz))
        Dim log = File.ReadAllText(logFile)
        File.Delete(logFile)
        Return log
    End Function

    <Fact>
    Public Sub AWrongPasswordIsRefusedWithItsMessage()
        Dim wiz = Connect("wrong")
        Assert.Equal("1", CStr(wiz.UltraTab1.SelectedTab.Tag))
        Assert.Contains(Messages, Function(m) m.Contains("Could not connect using the target credentials and server provided."))
        wiz.Dispose()
    End Sub

    <Fact>
    Public Sub ContactsArePickedThroughTheAccountPickerAndExported()
        Dim wiz = Connect("Target#Pass1")
        Assert.Equal("2", CStr(wiz.UltraTab1.SelectedTab.Tag))
        Dim pickerList = Path.Combine(_work, "picker.txt")
        Pick(wiz, "Contacts", "Fred", pickerList)
        Pick(wiz, "Contacts")
        ' The filter left Fred alone; picking the whole OU again adds the others once each.
        Assert.Contains("Fred Foreign", File.ReadAllText(pickerList))
        Assert.DoesNotContain("Gina Guest", File.ReadAllText(pickerList))
        Assert.Equal({"Fred Foreign", "Gina Guest", "Hank Admin"}, wiz.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t))
        Dim selection = Path.Combine(_work, "selection.TAB")
        Answering(Sub() wiz.cmdExportSelectionList.PerformClick(), SaveAs(selection))
        Assert.Contains("Gina Guest" & vbTab & "partner.example" & vbTab & "SMTP:gguest@partner.example" & vbTab & "CN=Gina Guest" & Ou, File.ReadAllLines(selection))
        wiz.Dispose()
    End Sub

    <Fact>
    Public Sub ThePickersTypeListPastedNamesAndConnectAsChangeWhatItLists()
        Dim picker As New frmAccountPicker(False)
        picker._PublicItems.SetRoot("127.0.0.2:389", "TARGET\Administrator", "Target#Pass1", "", False)
        picker._PublicItems.EnabledObjectTypes = frmObjectTypes.DefaultType.Contacts
        picker._PublicItems.AvailableObjectTypes = frmObjectTypes.DefaultType.Groups Or frmObjectTypes.DefaultType.Contacts
        Dim listed = Function() picker.dsMain.Rows.Cast(Of Infragistics.Win.UltraWinDataSource.UltraDataRow).Select(Function(r) CStr(r("DisplayName"))).OrderBy(Function(n) n).ToArray()
        Answering(Sub() picker.ShowDialog(),
                  Sub(f)
                      picker.btnShowTree.PerformClick()
                      picker.AdTree.TopNode.Nodes.Cast(Of UltraTreeNode).First(Function(n) n.Text = "Contacts").Selected = True
                      picker.popTree.Close()
                      Assert.Equal({"Fred Foreign", "Gina Guest", "Hank Admin"}, listed())
                      Answering(Sub() picker.btnShowTypes.PerformClick(),
                                Sub(t)
                                    CType(t, frmObjectTypes).panelMain.Controls.OfType(Of ComponentFactory.Krypton.Toolkit.KryptonCheckBox).Single(Function(c) c.Text = "Groups").Checked = True
                                    CType(t, frmObjectTypes).btnOK.PerformClick()
                                End Sub)
                      Assert.Equal("Contacts, Groups", picker.lblTypes.Text)
                      Assert.Contains("Partners", listed())
                      Answering(Sub() picker.btnLoadListFromClipboard.PerformClick(),
                                Sub(c)
                                    CType(c, frmLoadFromClipboard).txtDetails.Text = "Fred;Gina"
                                    CType(c, frmLoadFromClipboard).btnOK.PerformClick()
                                End Sub)
                      Assert.Equal({"Fred Foreign", "Gina Guest"}, listed())
                      Answering(Sub() picker.btnConnectAs.PerformClick(),
                                Sub(c)
                                    CType(c, frmConnectAs).txtUsername.Text = "TARGET\Administrator"
                                    CType(c, frmConnectAs).txtPassword.Text = "Target#Pass1"
                                    CType(c, frmConnectAs).KryptonButton1.PerformClick()
                                End Sub)
                      ' Connecting again starts over at the top of the directory.
                      Assert.Equal("DC=target,DC=example", picker.AdTree.SelectedNode.DistinguishedName)
                      Assert.Empty(listed())
                      picker.btnCancel.PerformClick()
                  End Sub)
    End Sub

    ''' <summary>Two groups that are members of each other, listed with groups as containers and subcontainers on.</summary>
    <Fact>
    Public Sub GroupsThatAreMembersOfEachOtherOpenAsContainers()
        Dim doc = XDocument.Load(_directoryFile)
        doc.Root.Elements("forest").Last().Add(<object dn=<%= "CN=Ring A" & Ou %> class="group" displayName="Ring A" groupType="8"><a n="member"><%= "CN=Ring B" & Ou %></a></object>,
            <object dn=<%= "CN=Ring B" & Ou %> class="group" displayName="Ring B" groupType="8"><a n="member"><%= "CN=Ring A" & Ou %></a></object>)
        doc.Save(_directoryFile)
        Dim picker As New frmAccountPicker(False)
        picker._PublicItems.SetRoot("127.0.0.2:389", "TARGET\Administrator", "Target#Pass1", "", False)
        picker._PublicItems.AvailableObjectTypes = frmObjectTypes.DefaultType.Groups
        picker._PublicItems.EnabledObjectTypes = frmObjectTypes.DefaultType.Groups
        Answering(Sub() picker.ShowDialog(),
                  Sub(f)
                      picker.btnShowTree.PerformClick()
                      picker.AdTree.TopNode.Nodes.Cast(Of UltraTreeNode).First(Function(n) n.Text = "Contacts").Selected = True
                      picker.popTree.Close()
                      picker.chkSubcontainers.Checked = True
                      picker.chkGroupsAsContainers.Checked = True
                      Assert.Equal({"Partners", "Ring A", "Ring B"}, picker.dsMain.Rows.Cast(Of Infragistics.Win.UltraWinDataSource.UltraDataRow).Select(Function(r) CStr(r("DisplayName"))).OrderBy(Function(n) n))
                      picker.btnCancel.PerformClick()
                  End Sub)
    End Sub

    <Fact>
    Public Sub TheScanCountsReadyContactsAndThoseWithIssuesAndExportsTheList()
        Dim wiz = Connect("Target#Pass1")
        Pick(wiz, "Contacts")
        ClickNext(wiz, 3)
        Scan(wiz)
        Assert.Equal("2 Ready, 0 Pending, 1 Have issues ", wiz.lblscanStatus.Text)
        ' Issues keep the wizard on the scan tab.
        ClickNext(wiz, 3)
        Dim list = Path.Combine(_work, "scan.TAB")
        Answering(Sub() wiz.cmdExportScanList.PerformClick(), SaveAs(list))
        Dim lines = File.ReadAllLines(list)
        Assert.Contains("Fred Foreign" & vbTab & "Ready" & vbTab, lines)
        Assert.Contains(lines, Function(l) l.StartsWith("Hank Admin" & vbTab & "Has Issues" & vbTab & "Duplicate object found matching MailNickName (Alias) to sAMAccountName"))
        wiz.Dispose()
    End Sub

    <Fact>
    Public Sub TheScanFlagsEachRuleAContactBreaks()
        Dim doc = XDocument.Load(_directoryFile)
        doc.Root.Elements("forest").Last().Add(<object dn="OU=Issues,DC=target,DC=example" class="organizationalUnit"/>,
            <object dn="CN=Ivy Alt,CN=Users,DC=target,DC=example" class="user" sAMAccountName="ivyalt"><a n="altRecipient"><%= "CN=Alt Contact,OU=Issues,DC=target,DC=example" %></a></object>)
        For Each c In {Contact("Migrated Already", "MIG$migrated"), Contact("Long Alias", "abcdefghijklmnopqrstu"), Contact("Same Alias", "ffreign"), Contact("Same Address", "saddress", <a n="proxyAddresses">smtp:gguest@partner.example</a>), Contact("Alt Contact", "altcontact"), Contact("Gone Contact", "gone"), Contact("Clean Contact", "clean")}
            c.@dn = c.@dn.Replace(Ou, ",OU=Issues,DC=target,DC=example")
            doc.Root.Elements("forest").Last().Add(c)
        Next
        doc.Save(_directoryFile)
        Dim wiz = Connect("Target#Pass1")
        Pick(wiz, "Issues")
        ' A picked contact removed before the scan is flagged alone; the others are still scanned.
        Using gone As New System.DirectoryServices.DirectoryEntry("LDAP://127.0.0.2/CN=Gone Contact,OU=Issues,DC=target,DC=example", "TARGET\Administrator", "Target#Pass1")
            gone.DeleteTree()
        End Using
        ClickNext(wiz, 3)
        Scan(wiz)
        Dim notes = wiz.ListView2.Items.Cast(Of ListViewItem).ToDictionary(Function(i) i.Text, Function(i) i.SubItems(1).Text & ": " & i.SubItems(2).Text)
        Assert.StartsWith("Has Issues: The contact object CN=Migrated Already,OU=Issues,DC=target,DC=example has already been migrated", notes("Migrated Already"))
        Assert.StartsWith("Has Issues: The contact object CN=Long Alias,OU=Issues,DC=target,DC=example has a MailNickName (Alias) that exceeds 20 characters", notes("Long Alias"))
        Assert.StartsWith("Has Issues: Duplicate object found matching MailNickName (Alias) for CN=Same Alias", notes("Same Alias"))
        Assert.StartsWith("Has Issues: Duplicate object found matching one or more ProxyAddresses", notes("Same Address"))
        Assert.StartsWith("Has Issues: The contact object is listed as an alternate recipient (not supported) on the following object(s):  CN=Ivy Alt", notes("Alt Contact"))
        Assert.StartsWith("Has Issues: The contact object CN=Gone Contact,OU=Issues,DC=target,DC=example could not be loaded.", notes("Gone Contact"))
        Assert.Equal("Ready: ", notes("Clean Contact"))
        Assert.Equal("1 Ready, 0 Pending, 6 Have issues ", wiz.lblscanStatus.Text)
        wiz.Dispose()
    End Sub

    <Fact>
    Public Sub ReadyContactsBecomeMailEnabledUsersAndTheirContactsAreRewrittenAndLogged()
        Dim wiz = Connect("Target#Pass1")
        Pick(wiz, "Contacts")
        ' Hank's alias is taken: he is removed from the selection before the scan.
        wiz.ListView1.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "Hank Admin").Selected = True
        wiz.cmdRemoveSelected.PerformClick()
        ClickNext(wiz, 3)
        Scan(wiz)
        ChooseContainer(wiz)
        Dim log = Convert(wiz)

        Dim fred = "CN=Fred Foreign,OU=Migrated,DC=target,DC=example"
        Assert.Equal({"ffreign"}, Values(fred, "mailNickname"))
        Assert.Equal({"SMTP:ffreign@partner.example"}, Values(fred, "targetAddress"))
        Assert.Equal({"ffreign"}, Values(fred, "sAMAccountName"))
        ' The contact's own addresses come over with its primary; the group takes the new user.
        Assert.Contains("SMTP:ffreign@partner.example", Values(fred, "proxyAddresses"))
        Assert.Contains(fred, Values("CN=Partners" & Ou, "member"))
        Assert.Equal({"TRUE"}, Values("CN=Gina Guest,OU=Migrated,DC=target,DC=example", "msExchHideFromAddressLists"))
        ' The contact is rewritten as migrated, its addresses kept behind a "$".
        Dim contact = "CN=Fred Foreign" & Ou
        Assert.Equal({"MIG$ffreign"}, Values(contact, "mailNickname"))
        Assert.Equal({"$SMTP:ffreign@partner.example", "MIGRATED:" & fred, "SMTP:ffreign.partner.example@HasBeenMigratedTo.NewMailEnabledUser"}, Values(contact, "proxyAddresses"))
        Assert.Equal({"TRUE"}, Values(contact, "msExchHideFromAddressLists"))
        Assert.StartsWith("Migrated to new MailEnabledUser on ", Values(contact, "info").Single())

        Assert.Equal("2", wiz.lblTotalCompleted.Values.ExtraText)
        Assert.True(wiz.CmdViewLog.Enabled)
        Assert.Contains("Mail-enabled the user " & fred, log)
        Assert.Contains("Conversion finished: 2 converted, 0 failed.", log)
        wiz.Dispose()
    End Sub

    <Fact>
    Public Sub CancelStopsTheConversionBeforeTheNextContact()
        Dim wiz = Connect("Target#Pass1")
        Pick(wiz, "Contacts", "Fred")
        Pick(wiz, "Contacts", "Gina")
        ClickNext(wiz, 3)
        Scan(wiz)
        ChooseContainer(wiz)
        ' The directory answers the conversion only once the cancel is confirmed, so the first
        ' contact is still being converted then.
        Dim gate = GetType(System.DirectoryServices.DirectoryEntry).Assembly.GetType("System.DirectoryServices.DirectoryStore").GetField("_gate", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Threading.Monitor.Enter(gate)
        Dim log = Convert(wiz, Sub()
                                   wiz.cmdCancel.PerformClick()
                                   Threading.Monitor.Exit(gate)
                               End Sub)
        Assert.Contains(Messages, Function(m) m.StartsWith("Confirm Cancel"))
        Assert.Contains("The conversion was cancelled.", log)
        Assert.Equal({"gguest"}, Values("CN=Gina Guest" & Ou, "mailNickname"))
        wiz.Dispose()
    End Sub

    ''' <summary>
    ''' The container browser's child listing: a listing that fails part way (here a second one on
    ''' the same helper, whose children are already held) reaches the caller instead of ending short.
    ''' </summary>
    <Fact>
    Public Sub AChildListingThatFailsPartWayReachesTheCaller()
        Dim helper As New AdClean.ADHelper
        Dim auth As New AdClean.ADBrowserAuthPackage("127.0.0.2", 389, System.DirectoryServices.AuthenticationTypes.Secure, "TARGET\Administrator", "", "Target#Pass1")
        Dim list = Sub() helper.GetChildEntries("LDAP://127.0.0.2/DC=target,DC=example", New ArrayList From {"organizationalUnit", "container", "domainDNS"}, auth, New ArrayList, AdClean.AdBrowser.AllowedObjectTypes.OnlyOUs)
        list()
        Assert.Contains(helper.Children.Values.Cast(Of AdClean.ADHelper.iObject), Function(c) c.ObjectName = "Contacts")
        Assert.Throws(Of ArgumentException)(list)
    End Sub
End Class
