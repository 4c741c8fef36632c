' Drives the steps of a setup wizard that defines a directory synchronization agreement between a
' source and a target organization: choosing the target object type, browsing source and target
' containers, building and test-running the source LDAP query, picking the link attribute and mail
' store, and writing a launch shortcut. Combo boxes store their chosen index as an enum value in
' their Tag, and later steps read those Tags rather than the visible text, so each index mapping
' must match the order of that combo's items. The shared _Options object feeds these steps;
' FrmWiz_Load either loads it from an agreement folder named on the command line or creates it
' fresh, and _ModifyMode marks a loaded agreement. Every edit to the source root, scope, filter
' type or filter text resets _QueryTestOK, and only a test query that returns a result collection
' sets it. Credentials for directory browsing and searching come from _SourceOrg or _TargetOrg.
Imports Ellerix.Migration.Staging.LDAP
Imports Ellerix.Migration.Staging.Logic
Imports System.IO
Imports System.Drawing
Imports System.ComponentModel
Imports System.DirectoryServices
Imports UI.Helper.CEM
Imports WUG = WindowsEnvironmentPickers.UserPickers
Imports WUGL = WindowsEnvironmentPickers.UserPickers.UserPicker
Imports Ellerix
Imports Ellerix.Migration.Staging
Imports IWshRuntimeLibrary

Partial Public Class FrmWiz
    Inherits System.Windows.Forms.Form

#Region "Target Step"

    ''' <summary>
    ''' Rebuilds the target object type list for the current user or group radio choice, then
    ''' selects the entry that matches _Options.TargetObjectType and stores that type in the combo's
    ''' Tag. Items.Clear resets SelectedIndex to -1, so if TargetObjectType matches none of the
    ''' listed cases, nothing is selected and Tag keeps its earlier value. DoLinkAttribute runs
    ''' before the list is rebuilt.
    ''' </summary>
    Private Sub PopulateTargetOptions()

        DoLinkAttribute()

        With cboTargetObjectType

            'Clear options

            .Items.Clear()

            If RdoUsers.Checked Then

                .Items.Add("Mailbox Enabled Users")
                .Items.Add("Mail Enabled Contacts")
                .Items.Add("Mail Enabled Users")
                ' The linked mailbox entry is left out when _Options.IsOffice365BasedTarget is
                ' set, so in that case the list holds three items with indices 0 to 2.
                If Not _Options.IsOffice365BasedTarget Then
                    .Items.Add("Linked Mailbox Enabled Users")
                End If
            ElseIf RdoGroups.Checked Then

                .Items.Add("Mail Enabled Universal Groups")

            End If


        End With

        ' The indices below must follow the order the items were added above, and
        ' cboTargetObjectType_SelectedIndexChanged must use the same mapping. Index 3, the linked
        ' mailbox entry, maps to MailboxEnabledUserLinked and is only added when the target is not Office 365
        ' based.
        If RdoUsers.Checked Then

            Select Case _Options.TargetObjectType

                Case iBase.ObjectType.MailboxEnabledUser

                    cboTargetObjectType.SelectedIndex = 0
                    cboTargetObjectType.Tag = iBase.ObjectType.MailboxEnabledUser

                Case iBase.ObjectType.MailEnabledContact

                    cboTargetObjectType.SelectedIndex = 1
                    cboTargetObjectType.Tag = iBase.ObjectType.MailEnabledContact

                Case iBase.ObjectType.MailEnabledUser

                    cboTargetObjectType.SelectedIndex = 2
                    cboTargetObjectType.Tag = iBase.ObjectType.MailEnabledUser


                Case iBase.ObjectType.MailboxEnabledUserLinked

                    cboTargetObjectType.SelectedIndex = 3
                    cboTargetObjectType.Tag = iBase.ObjectType.MailboxEnabledUserLinked


            End Select

        Else

            ' Tag is assigned after SelectedIndex because changing the index raises
            ' SelectedIndexChanged, whose handler writes ObjectType.MailboxEnabledUser for index 0. Assigning
            ' here afterwards leaves Group in place for group mode.
            cboTargetObjectType.SelectedIndex = 0
            cboTargetObjectType.Tag = iBase.ObjectType.MailEnabledGroup

        End If

        ' The target location field and the visible options tab come from _Options. The tab choice
        ' follows _Options.IsGroupMode, not the radio buttons, so exactly one of the "group" and
        ' "user" tabs is shown.
        txttargetLDAPPAth.Text = _Options.TargetLocation

        If _Options.IsGroupMode Then
            UltraTabControl2.Tabs("group").Visible = True
            UltraTabControl2.Tabs("user").Visible = False
        Else
            UltraTabControl2.Tabs("group").Visible = False
            UltraTabControl2.Tabs("user").Visible = True
        End If

    End Sub

#End Region
#Region "A: CmdBack_Click()1.5"

    ''' <summary>
    ''' Moves the wizard back one tab. Each tab's Tag is used as its position in Tabs, so every Tag
    ''' must equal its tab's index; for example, from the tab tagged 3 this selects Tabs(2).
    ''' AllowTabChange is True only while this code switches the tab and is set back to False
    ''' straight after.
    ''' </summary>
    Private Sub CmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBack.Click

        Dim currentTabIndex As Integer = UltraTab1.SelectedTab.Tag

        If currentTabIndex > 0 Then

            AllowTabChange = True

            UltraTab1.SelectedTab = UltraTab1.Tabs(currentTabIndex - 1)

            AllowTabChange = False

            ' Leaving the tab tagged 7 restores the next button's caption to "&Next >", where the
            ' ampersand makes N its access key.
            If currentTabIndex = 7 Then

                cmdNext.Text = "&Next >"

            End If

        Else

            ' On the tab tagged 0 there is nothing to go back to, so the button is disabled
            ' instead.
            CmdBack.Enabled = False

        End If

    End Sub

#End Region
#Region "Run Query"

    ''' <summary>
    ''' Translates the chosen source search type into a FilterSearchType in the combo's Tag, which
    ''' CmdTest_Click reads. Group mode offers two entries (custom, mail enabled groups) and user
    ''' mode offers four (custom, contacts, mailbox users, mail enabled users), and these index
    ''' mappings must match the combo's item order. Any other index leaves both Tag and the filter
    ''' box unchanged.
    ''' </summary>
    Private Sub cboSourceSearchType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSourceSearchType.SelectedIndexChanged

        _QueryTestOK = False

        If _Options.IsGroupMode Then

            Dim Index = cboSourceSearchType.SelectedIndex

            Select Case Index

                Case 0

                    ' The custom entry unlocks the filter box and keeps whatever text it already
                    ' holds.
                    txtSourceLDAPQueryString.Enabled = True
                    txtSourceLDAPQueryString.ReadOnly = False
                    cboSourceSearchType.Tag = [Migration].Staging.iBase.FilterSearchType.Custom

                Case 1

                    txtSourceLDAPQueryString.Enabled = False
                    txtSourceLDAPQueryString.ReadOnly = True
                    ' Predefined types fill the filter box from GetSearchString and lock it.
                    ' Setting Text also raises txtSourceLDAPQueryString_TextChanged, which clears
                    ' _QueryTestOK again.
                    txtSourceLDAPQueryString.Text = GetSearchString(Migration.Staging.iBase.FilterSearchType.MailEnabledGroup)
                    cboSourceSearchType.Tag = [Migration].Staging.iBase.FilterSearchType.MailEnabledGroup

            End Select


        Else

            Dim Index = cboSourceSearchType.SelectedIndex

            Select Case Index

                Case 0

                    txtSourceLDAPQueryString.Enabled = True
                    txtSourceLDAPQueryString.ReadOnly = False
                    cboSourceSearchType.Tag = [Migration].Staging.iBase.FilterSearchType.Custom

                Case 1

                    txtSourceLDAPQueryString.Enabled = False
                    txtSourceLDAPQueryString.ReadOnly = True
                    txtSourceLDAPQueryString.Text = GetSearchString(Migration.Staging.iBase.FilterSearchType.MailEnabledContact)
                    cboSourceSearchType.Tag = [Migration].Staging.iBase.FilterSearchType.MailEnabledContact

                Case 2
                    txtSourceLDAPQueryString.Enabled = False
                    txtSourceLDAPQueryString.ReadOnly = True
                    txtSourceLDAPQueryString.Text = GetSearchString(Migration.Staging.iBase.FilterSearchType.MailboxEnabledUser)
                    cboSourceSearchType.Tag = [Migration].Staging.iBase.FilterSearchType.MailboxEnabledUser

                Case 3

                    txtSourceLDAPQueryString.Enabled = False
                    txtSourceLDAPQueryString.ReadOnly = True
                    txtSourceLDAPQueryString.Text = GetSearchString(Migration.Staging.iBase.FilterSearchType.MailEnabledUser)
                    cboSourceSearchType.Tag = [Migration].Staging.iBase.FilterSearchType.MailEnabledUser

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Returns True at once for a 64-bit process. For a 32-bit process it returns True only when
    ''' the IsWow64Process check reports WOW64, meaning 64-bit Windows. Any exception during that
    ''' check gives False.
    ''' </summary>
    Private Function Is64BitOperatingSystem() As Boolean
        Dim isWow64 As Boolean = False

        ' Check if this process is natively an x64 process. If it is, it 
        ' certainly wasn't launched via Wow64. 
        If IntPtr.Size = 8 Then Return True

        ' Check if this process is an x86 process running on x64 Windows. If
        ' so, then it was definitively launched via Wow64. 
        Try
            ' AndAlso short-circuits, so IsWow64Process is called only when kernel32.dll exports
            ' it, and isWow64 is consulted only when that call returns True; otherwise the result
            ' is False.
            Return ((DoesWin32MethodExist("kernel32.dll", "IsWow64Process")) AndAlso IsWow64Process(GetCurrentProcess(), isWow64)) AndAlso isWow64

        Catch ex As Exception

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks whether a loaded module exports a named function by looking up the module handle and
    ''' then the function's address. A zero handle or a zero address gives False, so a module that
    ''' is not already loaded counts as lacking the method.
    ''' </summary>
    Private Shared Function DoesWin32MethodExist(ByVal moduleName As String, ByVal methodName As String) As Boolean
        Dim moduleHandle As IntPtr = GetModuleHandle(moduleName)
        If moduleHandle = IntPtr.Zero Then
            Return False
        End If
        Return (GetProcAddress(moduleHandle, methodName) <> IntPtr.Zero)
    End Function

    ''' <summary>
    ''' Maps the scope combo's index to a SearchScope in its Tag: 0 is Base (the root object only),
    ''' 1 is OneLevel (its direct children) and 2 is Subtree (the root and everything below it).
    ''' CmdTest_Click passes this Tag to the query, and an index outside 0 to 2 leaves the old Tag
    ''' in place.
    ''' </summary>
    Private Sub cbosourceSearchScope_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbosourceSearchScope.SelectedIndexChanged

        _QueryTestOK = False

        Dim Index = cbosourceSearchScope.SelectedIndex

        Select Case Index

            Case 0
                cbosourceSearchScope.Tag = DirectoryServices.SearchScope.Base
            Case 1
                cbosourceSearchScope.Tag = DirectoryServices.SearchScope.OneLevel
            Case 2
                cbosourceSearchScope.Tag = DirectoryServices.SearchScope.Subtree

        End Select

    End Sub

    ''' <summary>
    ''' Opens the directory browser against the source or target organization and returns the picked
    ''' object's path, or an empty string when the dialog does not end with OK. selectedObject picks
    ''' which property is returned: "DN" gives the dialog's DN, "ContainerPath" gives
    ''' SelectedObjectDN, and any other value gives an empty string.
    ''' </summary>
    Private Function ShowTreeView(ByVal allowedObject As AdBrowser.AllowedObjectTypes, ByVal allowedContainerSelection As Boolean, ByVal selectedObject As String, ByVal allowMultiSelection As Boolean, ByVal Location As FromLocation, Optional ByVal DialogTitle As String = "Select an object") As String

        Dim myFrm As New FormBrowseAD
        Dim txtTemp As String = String.Empty
        Dim AuthenticationPackage As New ADBrowserAuthPackage
        Dim ReturnValue As String = String.Empty

        ' SET SOME BROWSE OPTIONS
        myFrm.AllowContainerSelection = allowedContainerSelection
        myFrm.AllowedObjectTypes = allowedObject
        myFrm.AllowMultiSelection = allowMultiSelection
        myFrm.DialogTitle = DialogTitle

        ' FastBind skips the object class lookup on bind, and ServerBind marks the path as naming
        ' a specific server, which matches the server name supplied in the package.
        AuthenticationPackage.authenticationType = AuthenticationTypes.FastBind Or AuthenticationTypes.ServerBind

        ' Credentials are copied from _SourceOrg or _TargetOrg depending on Location; any other
        ' Location leaves the package without credentials.
        Select Case Location

            Case FromLocation.Source

                AuthenticationPackage.Domain = _SourceOrg.Creds.Domain
                AuthenticationPackage.Password = _SourceOrg.Creds.Password
                AuthenticationPackage.ServerName = _SourceOrg.Creds.ServerName
                AuthenticationPackage.UserName = _SourceOrg.Creds.Username
                AuthenticationPackage.Port = _SourceOrg.Creds.LdapPort

            Case FromLocation.Target

                AuthenticationPackage.Domain = _TargetOrg.Creds.Domain
                AuthenticationPackage.Password = _TargetOrg.Creds.Password
                AuthenticationPackage.ServerName = _TargetOrg.Creds.ServerName
                AuthenticationPackage.UserName = _TargetOrg.Creds.Username
                AuthenticationPackage.Port = _TargetOrg.Creds.LdapPort

        End Select

        myFrm.AuthPackage = AuthenticationPackage

        myFrm.ShowDialog()

        Try

            If myFrm.DialogResult = DialogResult.OK Then

                If selectedObject = "DN" Then

                    ReturnValue = myFrm.DN

                ElseIf selectedObject = "ContainerPath" Then

                    ReturnValue = myFrm.SelectedObjectDN

                End If

            End If

            myFrm.Dispose()

            Return ReturnValue

        Catch ex As Exception

            Throw ex

        End Try


    End Function

    ''' <summary>
    ''' Lets the user pick the source root container, limited to a single organizational unit. A new
    ''' root invalidates any earlier test result, and a cancelled browse clears the field because
    ''' ShowTreeView then returns an empty string.
    ''' </summary>
    Private Sub butBrowseforSourceRoot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrowseforSourceRoot.Click

        _QueryTestOK = False

        Dim txt As String = String.Empty

        txt = ShowTreeView(AdBrowser.AllowedObjectTypes.OnlyOUs, True, "ContainerPath", False, FromLocation.Source)

        If Not String.IsNullOrEmpty(txt) Then

            txtsourceRoot.Text = txt

        Else

            txtsourceRoot.Text = ""

        End If


    End Sub

    ''' <summary>
    ''' Validates the source settings, runs the source query once and reports how many results came
    ''' back, setting _QueryTestOK to True whenever a result collection is returned. DoFilterString
    ''' builds the filter from the filter text and the four hidden/disabled check boxes, and the
    ''' same call is repeated for the message so the filter shown matches the one that ran.
    ''' </summary>
    Private Sub CmdTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdTest.Click


        ' Check the input for basic validity.
        If txtsourceRoot.Text = String.Empty Then

            MsgBox("You must specify an LDAP path to source objects from prior to running a test query", MsgBoxStyle.Exclamation, "No source from path")
            Exit Sub

        End If

        ' Only a custom filter type needs typed text, since predefined types already filled the
        ' box in cboSourceSearchType_SelectedIndexChanged. The Tag is read through CInt, so it
        ' must hold a FilterSearchType value.
        If CInt(cboSourceSearchType.Tag) = iBase.FilterSearchType.Custom Then

            If txtSourceLDAPQueryString.Text = String.Empty Then

                MsgBox("You have selected to use a custom filter, however, not filter string has been provided. Please provide a filter string and try again.", MsgBoxStyle.Information, "No filter string")
                Exit Sub

            End If

        End If

        Dim usrCursor As Cursor

        usrCursor = Cursor.Current

        ' The previous cursor is saved so the Finally block can restore it and hide the progress
        ' label whether the query succeeds, returns nothing or throws. Refresh paints the label
        ' before the blocking search starts.
        Me.Cursor = Cursors.WaitCursor

        lblTestQuery.Visible = True
        Me.Refresh()

        ' Cleared before the run so that a failed or thrown query never leaves an earlier success
        ' standing.
        _QueryTestOK = False


        Try


            Dim res As SearchResultCollection = Nothing
            ' cbosourceSearchScope.Tag is passed as the SearchScope chosen in
            ' cbosourceSearchScope_SelectedIndexChanged.
            res = RunQuery_QueryBasedGroup(_SourceOrg.Creds, txtsourceRoot.Text, cbosourceSearchScope.Tag, DoFilterString(txtSourceLDAPQueryString.Text, chkExcludeHiddenFromAB.Checked, chkExcludeDisabledWindows.Checked, chkonlyHiddenfromAddressbook.Checked, chkOnlyDisabledUsers.Checked))
            If (Not res Is Nothing) Then

                MsgBox("The query " & DoFilterString(txtSourceLDAPQueryString.Text, chkExcludeHiddenFromAB.Checked, chkExcludeDisabledWindows.Checked, chkonlyHiddenfromAddressbook.Checked, chkOnlyDisabledUsers.Checked) & " was successful and returned (" + res.Count.ToString() + ") total results.", MsgBoxStyle.Information, "Success")
                _QueryTestOK = True


            Else

                MsgBox("The query did not return any results. Please make sure your query string, domain controller, username, domain, and password are correct and try again.", MsgBoxStyle.Information, "No results")

            End If

        Catch ex As Exception

            ' Exceptions end up here as a message box and leave _QueryTestOK False; this includes
            ' the credential and bind failures thrown by RunQuery_QueryBasedGroup.
            MsgBox("Error running query." & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Query Error")

        Finally

            Me.Cursor = usrCursor
            lblTestQuery.Visible = False

        End Try

    End Sub

    ''' <summary>
    ''' Binds to the search root with the given credentials and returns every match of the filter
    ''' through FindAll, loading the properties listed in _Options.SourceFilter.PropertiesToLoad.
    ''' The server name, domain and user name must not be Nothing; the password is not checked.
    ''' </summary>
    Private Function RunQuery_QueryBasedGroup(ByRef Creds As NetCredential, ByVal RootDN As String, ByVal SearchScope As SearchScope, ByVal Filerstring As String) As System.DirectoryServices.SearchResultCollection

        If Creds.ServerName Is Nothing Then
            Throw New ArgumentNullException("A value Domain controller is required")
        End If

        If Creds.Domain Is Nothing Then
            Throw New ArgumentNullException("A value Domain is required")
        End If

        If Creds.Username Is Nothing Then
            Throw New ArgumentNullException("A value UserName is required")
        End If


        Dim SearchIn As DirectoryEntry = Nothing

        ' The bind path is server:port, with "/" and the root DN appended when a root is given.
        ' For example, server dc1, port 389 and root OU=Staff,DC=corp,DC=local give
        ' dc1:389/OU=Staff,DC=corp,DC=local, while an empty root gives just dc1:389.
        If String.IsNullOrEmpty(RootDN) Then

            SearchIn = GetAdObject(Creds.ServerName & ":" & Creds.LdapPort.ToString(), Creds.Domain, Creds.Username, Creds.Password, False, False, Nothing)

        Else

            SearchIn = GetAdObject(Creds.ServerName & ":" & Creds.LdapPort.ToString() & "/" & RootDN, Creds.Domain, Creds.Username, Creds.Password, False, False, Nothing)

        End If

        ' A Nothing entry from GetAdObject becomes an exception here, so a search never starts
        ' without a bound root.
        If SearchIn Is Nothing Then

            Throw New Exception("Could not bind to the source directory object. Make sure the information is correct and try again")

        End If

        Dim SearchIt As DirectorySearcher = CreateDirectorySearcher(True, SearchIn, SearchScope, Filerstring, _Options.SourceFilter.PropertiesToLoad.ToArray)

        RunQuery_QueryBasedGroup = SearchIt.FindAll

    End Function

    ''' <summary>
    ''' Any edit to the filter text invalidates the last test query.
    ''' </summary>
    Private Sub txtSourceLDAPQueryString_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSourceLDAPQueryString.TextChanged

        _QueryTestOK = False

    End Sub

    ''' <summary>
    ''' Picks the target container for new objects from the target organization. When
    ''' _Options.IsOffice365BasedTarget is set, the field is cleared and no browser is shown; a
    ''' cancelled browse also clears it.
    ''' </summary>
    Private Sub ButBrowseForNewTargetContiner_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButBrowseForNewTargetContiner.Click

        If _Options.IsOffice365BasedTarget = True Then

            MsgBox("This is value is not required when targeting Office 365 and should be left blank.", MsgBoxStyle.Exclamation, "Value not required")
            txttargetLDAPPAth.Text = String.Empty

        Else

            Dim txt As String = ShowTreeView(AdBrowser.AllowedObjectTypes.OnlyOUs, True, "ContainerPath", False, FromLocation.Target)

            If Not String.IsNullOrEmpty(txt) Then

                txttargetLDAPPAth.Text = txt

            Else

                txttargetLDAPPAth.Text = ""

            End If

        End If


    End Sub

    ''' <summary>
    ''' Translates the chosen link attribute into a LinkAttrib value in the combo's Tag, with
    ''' indices 0 to 15 matching the combo's item order. When _Options.HasRun is set, the selection
    ''' is first compared with the saved _Options.LinkAttribute; if the chosen index maps to a
    ''' different attribute, a warning is shown and DoLinkAttribute is called.
    ''' </summary>
    Private Sub cboLinkAttribute_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLinkAttribute.SelectedIndexChanged

        If _Options.HasRun Then


            Dim AllowedToChange As Boolean = False

            Select Case cboLinkAttribute.SelectedIndex

                Case 0

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.Department Then AllowedToChange = True

                Case 1

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.MailNickName Then AllowedToChange = True

                Case 2

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.EmployeeNumber Then AllowedToChange = True


                Case 3

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.Comment Then AllowedToChange = True


                Case 4

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.c Then AllowedToChange = True


                Case 5

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.cn Then AllowedToChange = True


                Case 6

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.l Then AllowedToChange = True


                Case 7

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.DisplayName Then AllowedToChange = True

                Case 8

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.extensionAttribute1 Then AllowedToChange = True


                Case 9

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.extensionAttribute2 Then AllowedToChange = True


                Case 10

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.extensionAttribute3 Then AllowedToChange = True


                Case 11

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.mail Then AllowedToChange = True


                Case 12

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.MsDSCloudExtensionAttribute1 Then AllowedToChange = True


                Case 13

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.physicalDeliveryOfficeName Then AllowedToChange = True

                Case 14

                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.sn Then AllowedToChange = True

                Case 15

                    ' Index 15 is the custom link attribute.
                    If _Options.LinkAttribute <> Migration.Staging.iBase.LinkAttrib.Custom Then AllowedToChange = True


            End Select

            If AllowedToChange Then

                MsgBox("This connection agreement has already been run and you cannot change the 'custom attribute'.", MsgBoxStyle.Exclamation, "Cant change custom attribute")
                DoLinkAttribute()

            End If

        End If

        ' The Tag is mapped from SelectedIndex as it stands after the check above, so it reflects
        ' whatever DoLinkAttribute left selected. An index outside 0 to 15 leaves the old Tag.
        Select Case cboLinkAttribute.SelectedIndex

            Case 0

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.Department

            Case 1

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.MailNickName

            Case 2

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.EmployeeNumber

            Case 3

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.Comment

            Case 4

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.c

            Case 5

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.cn

            Case 6

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.l

            Case 7

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.DisplayName

            Case 8

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.extensionAttribute1

            Case 9

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.extensionAttribute2

            Case 10

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.extensionAttribute3

            Case 11

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.mail

            Case 12

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.MsDSCloudExtensionAttribute1

            Case 13

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.physicalDeliveryOfficeName

            Case 14

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.sn

            Case 15

                cboLinkAttribute.Tag = [Migration].Staging.iBase.LinkAttrib.Custom

        End Select


    End Sub

    ''' <summary>
    ''' Keeps the target combo's Tag in step with its index, using the same order as
    ''' PopulateTargetOptions. Index 3 exists only when the linked mailbox entry was added.
    ''' </summary>
    Private Sub cboTargetObjectType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTargetObjectType.SelectedIndexChanged

        Select Case cboTargetObjectType.SelectedIndex

            Case 0

                cboTargetObjectType.Tag = iBase.ObjectType.MailboxEnabledUser

            Case 1

                cboTargetObjectType.Tag = iBase.ObjectType.MailEnabledContact

            Case 2

                cboTargetObjectType.Tag = iBase.ObjectType.MailEnabledUser

            Case 3

                cboTargetObjectType.Tag = iBase.ObjectType.MailboxEnabledUserLinked

        End Select


    End Sub

    ''' <summary>
    ''' This handler and rdomergetarget_CheckedChanged keep the two collision options opposite each
    ''' other. Each sets the other's Checked, and CheckedChanged is raised only when the value
    ''' actually changes, so the pair settles after one round instead of looping.
    ''' </summary>
    Private Sub rdoDontCreateOnCollision_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoDontCreateOnCollision.CheckedChanged

        If rdoDontCreateOnCollision.Checked Then

            rdomergetarget.Checked = False

        Else

            rdomergetarget.Checked = True

        End If


    End Sub

    ''' <summary>
    ''' A mail store can be browsed for only while the override is checked. Unchecking it also
    ''' clears the chosen store so no stale value remains.
    ''' </summary>
    Private Sub ChkOverrideDefaultMailstore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkOverrideDefaultMailstore.CheckedChanged

        If ChkOverrideDefaultMailstore.Checked Then

            cmdBrowseForMailstore.Enabled = True

        Else

            cmdBrowseForMailstore.Enabled = False
            txtMailboxStoreOverride.Text = String.Empty

        End If

    End Sub

    ''' <summary>
    ''' The target SMTP namespace is editable only while coexistence is enabled, and it is cleared
    ''' when coexistence is switched off.
    ''' </summary>
    Private Sub chkEnableCoexistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableCoexistance.CheckedChanged

        If chkEnableCoexistance.Checked = True Then

            txtTargetSMTPNamesapce.Enabled = True
            txtTargetSMTPNamesapce.ReadOnly = False


        Else

            txtTargetSMTPNamesapce.Enabled = False
            txtTargetSMTPNamesapce.ReadOnly = True

            txtTargetSMTPNamesapce.Text = ""


        End If

    End Sub

    ''' <summary>
    ''' Opens the mail store browser against the target organization, passing its credentials and
    ''' version string. OK with a store name fills the override, OK with an empty name keeps the
    ''' current text, and any other result clears it. When _Options.IsOffice365BasedTarget is set,
    ''' only a warning is shown and the field is left unchanged.
    ''' </summary>
    Private Sub cmdBrowseForMailstore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseForMailstore.Click

        If _Options.IsOffice365BasedTarget Then

            MsgBox("This setting does not apply to Office 365 based targets and should be left blank.", MsgBoxStyle.Exclamation, "Setting not required")

        Else

            Dim mForm As New FormStorageBrowse

            mForm.DomainController = _TargetOrg.Creds.ServerName
            mForm.Domain = _TargetOrg.Creds.Domain
            mForm.LdapPort = _TargetOrg.Creds.LdapPort
            mForm.UserName = _TargetOrg.Creds.Username
            mForm.Password = _TargetOrg.Creds.Password
            mForm.TargetVersion = _TargetOrg.ExchangeVersionString

            Try

                mForm.ShowDialog(Me)

                If mForm.DialogResult = Windows.Forms.DialogResult.OK Then

                    If mForm.MailStore <> String.Empty Then

                        txtMailboxStoreOverride.Text = mForm.MailStore

                    End If

                Else

                    txtMailboxStoreOverride.Text = ""

                End If


            Catch ex As Exception

                ' ex.ToString puts the exception type and stack trace into the message, not just
                ' its text.
                MsgBox("Error with mail store selection. Error: " & ex.ToString, MsgBoxStyle.Critical, "Error")

            End Try

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Mirror of rdoDontCreateOnCollision_CheckedChanged: whichever option changes, the other takes
    ''' the opposite state.
    ''' </summary>
    Private Sub rdomergetarget_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdomergetarget.CheckedChanged

        If rdomergetarget.Checked Then

            rdoDontCreateOnCollision.Checked = False

        Else

            rdoDontCreateOnCollision.Checked = True

        End If

    End Sub

#Region "Services"


    ''' <summary>
    ''' Writes a RunAgreement.lnk shortcut into ShortCutPath. The shortcut starts the staging engine
    ''' executable from the application folder, with ShortCutPath as both its argument and its
    ''' working directory. Returns True once the shortcut is saved and False on any exception, with
    ''' no further detail.
    ''' </summary>
    Public Function CreateShortCut(ByVal ShortCutPath As String, ByVal AgreementName As String) As Boolean

        Try

            Dim shortcutObject As New WshShell

            Dim desktopPath As String = shortcutObject.SpecialFolders.Item("Desktop")

            Dim shortCut As IWshRuntimeLibrary.IWshShortcut = shortcutObject.CreateShortcut(ShortCutPath & "\RunAgreement.lnk")

            With shortCut

                .TargetPath = My.Application.Info.DirectoryPath & "\" & "Ellerix.Staging.Engine.exe"
                ' WindowStyle 1 opens the engine in a normal window, and icon index 0 takes the
                ' executable's first icon.
                .WindowStyle = 1
                .Description = "Run " & AgreementName & " connection agreement"
                .WorkingDirectory = ShortCutPath
                .IconLocation = My.Application.Info.DirectoryPath & "\" & "Ellerix.Staging.Engine.exe, 0"

                ' The path is wrapped in quotes so that a folder containing spaces arrives as one
                ' argument; for example, C:\Agreements\Sales becomes "C:\Agreements\Sales".
                .Arguments = """" & ShortCutPath & """"

                .Save()

            End With

            Return True

        Catch ex As Exception

            Return False


        End Try

    End Function

#End Region

    ''' <summary>
    ''' Opens the documentation with the system's default handler when help is requested; if that
    ''' fails, the address is shown in a message instead.
    ''' </summary>
    Private Sub FrmWiz_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Try

            System.Diagnostics.Process.Start("http://download.vendor.example/docs/collaborationsuite.pdf")

        Catch ex As Exception

            MsgBox("Sorry, help is not available at this time. Visit http://download.vendor.example/docs/collaborationsuite.pdf for help.")


        End Try

    End Sub

    ''' <summary>
    ''' Sets up the form: shows the file version with a 32 or 64 bit prefix, loads an existing
    ''' agreement when a folder is given as the first command-line argument, and fixes the user or
    ''' group choice. A failed version lookup only blanks the label.
    ''' </summary>
    Private Sub FrmWiz_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Try

            Dim myFileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
            ' Show the version number.

            If is64bit Then

                lblversion.Text = "(64 bit) Version: " & myFileVersionInfo.FileVersion.ToString

            Else

                lblversion.Text = "(32 bit) Version: " & myFileVersionInfo.FileVersion.ToString

            End If

        Catch ex As Exception

            lblversion.Text = String.Empty

        End Try

        '-- If an argument path is passed then we are running in modify mode

        Try

            ' Any argument sends the form down the load path. The folder must exist and contain
            ' options.dat; otherwise a message is shown and the form closes.
            If My.Application.CommandLineArgs.Count Then

                If Not (My.Application.CommandLineArgs.Item(0) Is Nothing) Then

                    If System.IO.Directory.Exists(My.Application.CommandLineArgs.Item(0)) Then

                        If System.IO.File.Exists(My.Application.CommandLineArgs.Item(0) & "\options.dat") Then

                            ' Both options.dat and Props.dat are read inside this Try, so a
                            ' missing or unreadable Props.dat is reported as a corrupt agreement,
                            ' just like bad options. _ModifyMode and _ModifyPath are set only
                            ' after both loads succeed.
                            Try

                                _Options = options.DeSerializeFromFile(My.Application.CommandLineArgs.Item(0) & "\options.dat")

                                _Props = New Migration.Staging.PropsCollection

                                _Props.DeSerializeFromFile(My.Application.CommandLineArgs.Item(0) & "\Props.dat")

                                '-- we are successful if we get this far

                                _ModifyMode = True

                                _ModifyPath = My.Application.CommandLineArgs.Item(0)

                                '-- now poulate
                                PopulateSourceCreds()

                                txtAgreementName.Text = _Options.AgreementDescription

                                moveNext = True

                            Catch ex As Exception

                                MsgBox("The select agreement " & My.Application.CommandLineArgs.Item(0) & " has one or more corrupt files and cannot be selected", MsgBoxStyle.Critical, ex.Message)
                                Me.Close()

                            End Try


                        Else

                            MsgBox("The selected agreement " & My.Application.CommandLineArgs.Item(0) & " does not seem to be valid. It's missing it's options data and cannot be selected.", MsgBoxStyle.Exclamation, "Problem with selection")
                            Me.Close()

                        End If

                    Else

                        MsgBox("The selected agreement " & My.Application.CommandLineArgs.Item(0) & " does not seem to be valid. Please try again.", MsgBoxStyle.Exclamation, "Problem with selection")
                        Me.Close()

                    End If

                End If

            Else

                ' With no arguments, a new agreement starts from default options.
                _Options = New options

            End If

        Catch ex As Exception

            MsgBox(ex.ToString)

        End Try

        ' The groups option is available only while Common.GroupSynchEnabled is True.
        If [Migration].Staging.Common.GroupSynchEnabled Then

            RdoGroups.Enabled = True

        Else

            RdoGroups.Enabled = False

        End If

        ' A loaded agreement keeps its mode: the matching radio is checked and the other is
        ' disabled, so a user agreement cannot be switched to groups or the reverse.
        If _ModifyMode Then

            If _Options.IsGroupMode Then

                RdoGroups.Checked = True
                RdoUsers.Enabled = False

            Else

                RdoUsers.Checked = True
                RdoGroups.Enabled = False

            End If

        End If

        ' AllowTabChange ends False, the same state CmdBack_Click restores after its own tab
        ' switch.
        AllowTabChange = False

    End Sub

    ''' <summary>
    ''' The "only hidden" and "exclude hidden" boxes are mutually exclusive, so checking one clears
    ''' the other. Clearing a box changes nothing else, so the two handlers cannot set each other
    ''' off in a loop.
    ''' </summary>
    Private Sub chkonlyHiddenfromAddressbook_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkonlyHiddenfromAddressbook.CheckedChanged

        If chkonlyHiddenfromAddressbook.Checked Then
            chkExcludeHiddenFromAB.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' The "only disabled" and "exclude disabled" boxes follow the same rule: checking one clears
    ''' the other, and clearing a box does nothing further.
    ''' </summary>
    Private Sub chkOnlyDisabledUsers_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkOnlyDisabledUsers.CheckedChanged

        If chkOnlyDisabledUsers.Checked Then
            chkExcludeDisabledWindows.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Counterpart of chkonlyHiddenfromAddressbook_CheckedChanged: checking this box clears "only
    ''' hidden".
    ''' </summary>
    Private Sub chkExcludeHiddenFromAB_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkExcludeHiddenFromAB.CheckedChanged

        If chkExcludeHiddenFromAB.Checked Then
            chkonlyHiddenfromAddressbook.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Counterpart of chkOnlyDisabledUsers_CheckedChanged: checking this box clears "only
    ''' disabled".
    ''' </summary>
    Private Sub chkExcludeDisabledWindows_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkExcludeDisabledWindows.CheckedChanged

        If chkExcludeDisabledWindows.Checked Then
            chkOnlyDisabledUsers.Checked = False
        End If
    End Sub



End Class
