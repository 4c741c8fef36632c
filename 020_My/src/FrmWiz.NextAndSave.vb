Imports System.IO
Imports Ellerix.Migration.Staging

Partial Public Class FrmWiz
    Inherits System.Windows.Forms.Form

    ' The source and target organisations found from the credentials of tabs 1 and 2.
    Private _SourceOrg As EXOrgInfo
    Private _TargetOrg As EXOrgInfo
    ' True once the source query of tab 3 has been tested with success.
    Private _QueryTestOK As Boolean
    ' Modify mode: the agreement folder given on the command line is saved over.
    Private _ModifyMode As Boolean
    Private _ModifyPath As String = String.Empty
    Private _Props As PropsCollection
    ' Whether the current Next click may move on to the next tab.
    Private moveNext As Boolean
    Private is64bit As Boolean = (IntPtr.Size = 8)

    Private Declare Function IsWow64Process Lib "kernel32" (ByVal hProcess As IntPtr, ByRef wow64Process As Boolean) As Boolean
    Private Declare Function GetCurrentProcess Lib "kernel32" () As IntPtr
    Private Declare Ansi Function GetModuleHandle Lib "kernel32" Alias "GetModuleHandleA" (ByVal moduleName As String) As IntPtr
    Private Declare Ansi Function GetProcAddress Lib "kernel32" (ByVal hModule As IntPtr, ByVal procName As String) As IntPtr
    Private Declare Ansi Function FindExecutableA Lib "shell32.dll" (ByVal lpFile As String, ByVal lpdirectory As String, ByVal lpResult As String) As IntPtr

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Checks the current tab and keeps its values in the agreement's options, then moves to the
    ''' next tab and shows the options there. On the last tab the agreement is saved into its
    ''' folder with its shortcut and, when asked, run at once.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click

        Dim CurrentTab As Integer = CType(UltraTab1.SelectedTab.Tag, Integer)

        Select Case CurrentTab
            Case 0
                If txtAgreementName.Text.Trim = String.Empty Then
                    MsgBox("You must provide a description for this agreement.", MsgBoxStyle.Exclamation, "Missing value")
                    Exit Sub
                End If
                _Options.AgreementDescription = txtAgreementName.Text
                _Options.IsGroupMode = RdoGroups.Checked

            Case 1
                If txtSource_DC.Text = String.Empty OrElse TxtSource_Domain.Text = String.Empty OrElse TxtSource_UserName.Text = String.Empty Then
                    MsgBox("The source domain controller, domain and username cannot be empty", MsgBoxStyle.Exclamation, "Missing value")
                    Exit Sub
                End If
                _SourceOrg = GetOrg(lblsourceChecks, txtSource_DC.Text, TxtSource_LDAP.Value, TxtSource_Domain.Text, TxtSource_UserName.Text, TxtSource_Password.Text)
                If _SourceOrg Is Nothing Then
                    MsgBox("Could not connect using the source credentials and server provided. Please make sure the username, domain, and password are correct and try again.", MsgBoxStyle.Exclamation, "Source connection failed")
                    Exit Sub
                End If
                _Options.SourceCreds = _SourceOrg.Creds

            Case 2
                If TabControl2.SelectedTab Is TabPage5 Then
                    If txtOffice365UserName.Text = String.Empty OrElse txtoffice365Password.Text = String.Empty Then
                        MsgBox("The Office 365 user name and password cannot be empty", MsgBoxStyle.Exclamation, "Missing value")
                        Exit Sub
                    End If
                    _TargetOrg = New EXOrgInfo With {.Creds = New NetCredential With {.IsOffice365Based = True, .Username = txtOffice365UserName.Text, .Password = txtoffice365Password.Text}}
                Else
                    If txtTarget_DC.Text = String.Empty OrElse txtTarget_Domain.Text = String.Empty OrElse txtTarget_UserName.Text = String.Empty Then
                        MsgBox("The target domain controller, domain and username cannot be empty", MsgBoxStyle.Exclamation, "Missing value")
                        Exit Sub
                    End If
                    _TargetOrg = GetOrg(lblTargetChecks, txtTarget_DC.Text, TxtTaget_LDAP.Value, txtTarget_Domain.Text, txtTarget_UserName.Text, txtTarget_password.Text)
                    If _TargetOrg Is Nothing Then
                        MsgBox("Could not connect using the target credentials and server provided. Please make sure the username, domain, and password are correct and try again.", MsgBoxStyle.Exclamation, "Target connection failed")
                        Exit Sub
                    End If
                End If
                _Options.IsOffice365BasedTarget = _TargetOrg.Creds.IsOffice365Based
                _Options.TargetCreds = _TargetOrg.Creds

            Case 3
                If Not _QueryTestOK Then
                    MsgBox("You must run a successful test of the source query before moving next.", MsgBoxStyle.Exclamation, "Query not tested")
                    Exit Sub
                End If
                With _Options.SourceFilter
                    .SearchRootDN = txtsourceRoot.Text
                    .SearchScope = cbosourceSearchScope.Tag
                    .SearchType = cboSourceSearchType.Tag
                    .CustomFilter = If(.SearchType = iBase.FilterSearchType.Custom, txtSourceLDAPQueryString.Text, String.Empty)
                    .ExcludeHiddenFromAddressBook = chkExcludeHiddenFromAB.Checked
                    .ExcludeDisabledWindowsAccounts = chkExcludeDisabledWindows.Checked
                    .OnlyHiddenFromAB = chkonlyHiddenfromAddressbook.Checked
                    .OnlyDisabledWindowsAccount = chkOnlyDisabledUsers.Checked
                End With

            Case 4
                If Not _Options.IsOffice365BasedTarget AndAlso txttargetLDAPPAth.Text = String.Empty Then
                    MsgBox("You must provide a container for all new objects to be created.", MsgBoxStyle.Exclamation, "Missing container")
                    Exit Sub
                End If
                _Options.TargetLocation = txttargetLDAPPAth.Text
                _Options.TargetObjectType = cboTargetObjectType.Tag
                _Options.LinkAttribute = cboLinkAttribute.Tag

            Case 5
                With _Options
                    .UseRecipientPolicys = chkuseRUS.Checked
                    .OverrideDefaultMailstoreAssignment = ChkOverrideDefaultMailstore.Checked
                    .OverrideMailstoreAssignment = txtMailboxStoreOverride.Text
                    .DeleteAndRecreate = chkDeleteAndRecreate.Checked
                    .TreatMatchingObjectsAsMatch = rdomergetarget.Checked
                    .FailObjectifTargetExists = Not rdomergetarget.Checked
                    .UpdateSourceWithX500 = chkUpdateSourceWithX500.Checked
                    .UseUSNBasedObjectTracking = ChkUseUSNBasedTracking.Checked
                    .PreserveSourceObjectContainerNames = chkPreserveSourceContainerNames.Checked
                    .GroupOptions = New GroupProps With {.RenamewithPrefix = chkRenamePrefix.Checked, .RenameWithSuffix = ChkRenameSuffix.Checked, .Prefix = txtprefix.Text, .Suffix = txtsuffix.Text,
                        .PreserveGroupManager = ChkPreserveManager.Checked, .PreserveGroupRestrictions = ChkPreserveRestrictions.Checked, .PreserveGroupLimits = ChkPreserveLimits.Checked,
                        .PrePostSamAccountNameAttribute = chkPrePostSamAccountName.Checked, .ProcessSourceGroupMemberDeletes = ChkSourceGroupIsAuth.Checked}
                    .UserOptions = New UserProps With {.RenamewithPrefix = chkrenamewithprefix_user.Checked, .RenameWithSuffix = chkrenamewithsuffix_user.Checked, .Prefix = txtprefix_user.Text, .Suffix = txtsuffix_User.Text,
                        .PrePostSamAccountNameAttribute = chkPrePostSamAccountName_User.Checked}
                    .PreScript = GetScript(chkRunPreScript, chkWaitForPreScripting, txtPreScriptFile, txtPreScriptEngine, txtPreScriptParameters)
                    .PostScript = GetScript(chkRunPostScript, chkWaitforPostScript, txtPostScriptFile, txtPostScriptEngine, txtPostScriptParameters)
                    .FinalizationScript = GetScript(chkRunPostJobScript, chkWaitforPostJobScript, txtPostJobScriptFile, txtPostJobScriptEngine, txtPostJobScriptParameters)
                End With

            Case 6
                _Options.EnableCoExistance = chkEnableCoexistance.Checked
                _Options.CoExistanceSMTPNameSpace = txtTargetSMTPNamesapce.Text

            Case 7
                SaveAgreement()
                Exit Sub
        End Select

        AllowTabChange = True
        UltraTab1.SelectedTab = UltraTab1.Tabs(CurrentTab + 1)
        AllowTabChange = False
        CmdBack.Enabled = True
        ShowTabOptions(CurrentTab + 1)

    End Sub

    ''' <summary>
    ''' The Exchange organisation of a forest, or Nothing when the server or the credentials fail.
    ''' </summary>
    Private Function GetOrg(ByVal checksLabel As Control, ByVal domainController As String, ByVal ldapPort As Integer, ByVal domain As String, ByVal userName As String, ByVal password As String) As EXOrgInfo
        Dim origncursor As Cursor = Cursor.Current
        Try
            checksLabel.Visible = True
            Cursor.Current = Cursors.WaitCursor
            Me.Refresh()
            Return GetExchangeOrgInfoFromForest(domainController, ldapPort, domain, userName, password)
        Catch ex As Exception
            Return Nothing
        Finally
            checksLabel.Visible = False
            Cursor.Current = origncursor
        End Try
    End Function

    ''' <summary>
    ''' Shows the agreement's options on the tab being entered.
    ''' </summary>
    Private Sub ShowTabOptions(ByVal tab As Integer)
        Select Case tab
            Case 2
                If _Options.TargetCreds Is Nothing Then Return
                With _Options.TargetCreds
                    If .IsOffice365Based Then
                        TabControl2.SelectedTab = TabPage5
                        txtOffice365UserName.Text = .Username
                        txtoffice365Password.Text = .Password
                    Else
                        txtTarget_DC.Text = .ServerName
                        TxtTaget_LDAP.Value = .LdapPort
                        txtTarget_Domain.Text = .Domain
                        txtTarget_UserName.Text = .Username
                        txtTarget_password.Text = .Password
                    End If
                End With

            Case 3
                ' The search types on offer, in the order of the combo's items.
                Dim SearchTypes() As iBase.FilterSearchType
                cboSourceSearchType.Items.Clear()
                If _Options.IsGroupMode Then
                    cboSourceSearchType.Items.AddRange({"Custom LDAP filter", "Mail enabled groups"})
                    SearchTypes = {iBase.FilterSearchType.Custom, iBase.FilterSearchType.MailEnabledGroup}
                Else
                    cboSourceSearchType.Items.AddRange({"Custom LDAP filter", "Mail enabled contacts", "Users having mailboxes", "Mail enabled users"})
                    SearchTypes = {iBase.FilterSearchType.Custom, iBase.FilterSearchType.MailEnabledContact, iBase.FilterSearchType.MailboxEnabledUser, iBase.FilterSearchType.MailEnabledUser}
                End If
                If cbosourceSearchScope.Items.Count = 0 Then cbosourceSearchScope.Items.AddRange({"Base", "One level", "Subtree"})
                With _Options.SourceFilter
                    Dim Index As Integer = Array.IndexOf(SearchTypes, .SearchType)
                    cboSourceSearchType.SelectedIndex = If(Index < 0, SearchTypes.Length - 1, Index)
                    If .SearchType = iBase.FilterSearchType.Custom Then txtSourceLDAPQueryString.Text = .CustomFilter
                    cbosourceSearchScope.SelectedIndex = .SearchScope
                    txtsourceRoot.Text = .SearchRootDN
                    chkExcludeHiddenFromAB.Checked = .ExcludeHiddenFromAddressBook
                    chkExcludeDisabledWindows.Checked = .ExcludeDisabledWindowsAccounts
                    chkonlyHiddenfromAddressbook.Checked = .OnlyHiddenFromAB
                    chkOnlyDisabledUsers.Checked = .OnlyDisabledWindowsAccount
                End With
                _QueryTestOK = False

            Case 4
                PopulateTargetOptions()

            Case 5
                With _Options
                    chkuseRUS.Checked = .UseRecipientPolicys
                    ChkOverrideDefaultMailstore.Checked = .OverrideDefaultMailstoreAssignment
                    cmdBrowseForMailstore.Enabled = .OverrideDefaultMailstoreAssignment
                    txtMailboxStoreOverride.Text = .OverrideMailstoreAssignment
                    chkDeleteAndRecreate.Checked = .DeleteAndRecreate
                    rdomergetarget.Checked = .TreatMatchingObjectsAsMatch
                    rdoDontCreateOnCollision.Checked = Not .TreatMatchingObjectsAsMatch
                    chkUpdateSourceWithX500.Checked = .UpdateSourceWithX500
                    ChkUseUSNBasedTracking.Checked = .UseUSNBasedObjectTracking
                    chkPreserveSourceContainerNames.Checked = .PreserveSourceObjectContainerNames
                    If .GroupOptions IsNot Nothing Then
                        chkRenamePrefix.Checked = .GroupOptions.RenamewithPrefix
                        ChkRenameSuffix.Checked = .GroupOptions.RenameWithSuffix
                        txtprefix.Text = .GroupOptions.Prefix
                        txtsuffix.Text = .GroupOptions.Suffix
                        ChkPreserveManager.Checked = .GroupOptions.PreserveGroupManager
                        ChkPreserveRestrictions.Checked = .GroupOptions.PreserveGroupRestrictions
                        ChkPreserveLimits.Checked = .GroupOptions.PreserveGroupLimits
                        chkPrePostSamAccountName.Checked = .GroupOptions.PrePostSamAccountNameAttribute
                        ChkSourceGroupIsAuth.Checked = .GroupOptions.ProcessSourceGroupMemberDeletes
                    End If
                    If .UserOptions IsNot Nothing Then
                        chkrenamewithprefix_user.Checked = .UserOptions.RenamewithPrefix
                        chkrenamewithsuffix_user.Checked = .UserOptions.RenameWithSuffix
                        txtprefix_user.Text = .UserOptions.Prefix
                        txtsuffix_User.Text = .UserOptions.Suffix
                        chkPrePostSamAccountName_User.Checked = .UserOptions.PrePostSamAccountNameAttribute
                    End If
                    ShowScript(.PreScript, chkRunPreScript, chkWaitForPreScripting, txtPreScriptFile, txtPreScriptEngine, txtPreScriptParameters)
                    ShowScript(.PostScript, chkRunPostScript, chkWaitforPostScript, txtPostScriptFile, txtPostScriptEngine, txtPostScriptParameters)
                    ShowScript(.FinalizationScript, chkRunPostJobScript, chkWaitforPostJobScript, txtPostJobScriptFile, txtPostJobScriptEngine, txtPostJobScriptParameters)
                End With

            Case 6
                chkEnableCoexistance.Checked = _Options.EnableCoExistance
                txtTargetSMTPNamesapce.Text = _Options.CoExistanceSMTPNameSpace

            Case 7
                cmdNext.Text = "&Finish"
        End Select
    End Sub

    Private Shared Function GetScript(ByVal run As CheckBox, ByVal wait As CheckBox, ByVal file As TextBox, ByVal engine As TextBox, ByVal parameters As TextBox) As ScriptOptions
        Return New ScriptOptions With {.RunScript = run.Checked, .WaitForScript = wait.Checked, .ScriptFile = file.Text, .ScriptEngine = engine.Text, .ScriptParameters = parameters.Text}
    End Function

    Private Shared Sub ShowScript(ByVal script As ScriptOptions, ByVal run As CheckBox, ByVal wait As CheckBox, ByVal file As TextBox, ByVal engine As TextBox, ByVal parameters As TextBox)
        If script Is Nothing Then Return
        run.Checked = script.RunScript
        wait.Checked = script.WaitForScript
        file.Text = script.ScriptFile
        engine.Text = script.ScriptEngine
        parameters.Text = script.ScriptParameters
    End Sub

    ''' <summary>
    ''' Writes options.dat and props.dat into the agreement folder (a new folder under the
    ''' connection agreement folder for a new agreement), the RunAgreement.lnk shortcut that runs
    ''' the engine on it, then starts the engine when asked and closes the wizard.
    ''' </summary>
    Private Sub SaveAgreement()
        Dim AgreementPath As String = _ModifyPath
        Try
            If Not _ModifyMode Then
                ' A new agreement synchronises the source schema's attributes of its object class.
                _Props = GetSchemaAttributes(_Options.SourceCreds, If(_Options.IsGroupMode, "group", "user"))
                SetDefaultSynchProps(_Props, _Options.IsOffice365BasedTarget)
                AgreementPath = Directory.CreateDirectory(Path.Combine(Ellerix.Migration.Staging.Common.ConnectionAgreementDir, "CA-" & Guid.NewGuid.ToString)).FullName
            End If
            _Options.AgreementFileSystemLocation = AgreementPath
            _Options.SerializeToFile(Path.Combine(AgreementPath, "options.dat"))
            _Props.SerializeToFile(Path.Combine(AgreementPath, "props.dat"))
            CreateShortCut(AgreementPath, _Options.AgreementDescription)
        Catch ex As Exception
            MsgBox("The agreement could not be saved. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error saving agreement")
            Exit Sub
        End Try

        If ChkExecuteNow.Checked Then
            Try
                Process.Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Ellerix.Staging.Engine.exe"), """" & AgreementPath & """")
            Catch ex As Exception
                MsgBox("Error starting the SynchEngine to execute the agreement now. The error was: " & ex.Message, MsgBoxStyle.Critical, "Cant execute now")
            End Try
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the link attribute choices and selects the agreement's link attribute.
    ''' </summary>
    Private Sub DoLinkAttribute()
        ' The attributes in the order of the combo's items, as cboLinkAttribute_SelectedIndexChanged maps them.
        Dim LinkAttributes() As iBase.LinkAttrib = {iBase.LinkAttrib.Department, iBase.LinkAttrib.MailNickName, iBase.LinkAttrib.EmployeeNumber, iBase.LinkAttrib.Comment,
            iBase.LinkAttrib.c, iBase.LinkAttrib.cn, iBase.LinkAttrib.l, iBase.LinkAttrib.DisplayName, iBase.LinkAttrib.extensionAttribute1, iBase.LinkAttrib.extensionAttribute2,
            iBase.LinkAttrib.extensionAttribute3, iBase.LinkAttrib.mail, iBase.LinkAttrib.MsDSCloudExtensionAttribute1, iBase.LinkAttrib.physicalDeliveryOfficeName, iBase.LinkAttrib.sn, iBase.LinkAttrib.Custom}
        If cboLinkAttribute.Items.Count = 0 Then
            For Each Attribute As iBase.LinkAttrib In LinkAttributes
                cboLinkAttribute.Items.Add(Attribute.ToString)
            Next
        End If
        cboLinkAttribute.SelectedIndex = Array.IndexOf(LinkAttributes, _Options.LinkAttribute)
    End Sub

    ''' <summary>
    ''' Shows the saved source credentials of the agreement being modified.
    ''' </summary>
    Private Sub PopulateSourceCreds()
        If _Options.SourceCreds Is Nothing Then Return
        With _Options.SourceCreds
            txtSource_DC.Text = .ServerName
            TxtSource_LDAP.Value = .LdapPort
            TxtSource_Domain.Text = .Domain
            TxtSource_UserName.Text = .Username
            TxtSource_Password.Text = .Password
        End With
    End Sub

End Class
