Partial Class FrmWiz
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmWiz))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab11 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab12 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab13 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab14 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Me.UltraTabPageControl9 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.rdomergetarget = New System.Windows.Forms.RadioButton()
        Me.cmdBrowseForMailstore = New System.Windows.Forms.Button()
        Me.chkUpdateSourceWithX500 = New System.Windows.Forms.CheckBox()
        Me.ChkOverrideDefaultMailstore = New System.Windows.Forms.CheckBox()
        Me.chkDeleteAndRecreate = New System.Windows.Forms.CheckBox()
        Me.chkuseRUS = New System.Windows.Forms.CheckBox()
        Me.rdoDontCreateOnCollision = New System.Windows.Forms.RadioButton()
        Me.txtMailboxStoreOverride = New System.Windows.Forms.TextBox()
        Me.UltraTabPageControl11 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.ChkSourceGroupIsAuth = New System.Windows.Forms.CheckBox()
        Me.chkPrePostSamAccountName = New System.Windows.Forms.CheckBox()
        Me.txtsuffix = New System.Windows.Forms.TextBox()
        Me.txtprefix = New System.Windows.Forms.TextBox()
        Me.ChkPreserveLimits = New System.Windows.Forms.CheckBox()
        Me.ChkPreserveRestrictions = New System.Windows.Forms.CheckBox()
        Me.ChkPreserveManager = New System.Windows.Forms.CheckBox()
        Me.ChkRenameSuffix = New System.Windows.Forms.CheckBox()
        Me.chkRenamePrefix = New System.Windows.Forms.CheckBox()
        Me.UltraTabPageControl12 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.chkPrePostSamAccountName_User = New System.Windows.Forms.CheckBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtsuffix_User = New System.Windows.Forms.TextBox()
        Me.txtprefix_user = New System.Windows.Forms.TextBox()
        Me.chkrenamewithsuffix_user = New System.Windows.Forms.CheckBox()
        Me.chkrenamewithprefix_user = New System.Windows.Forms.CheckBox()
        Me.UltraTabPageControl10 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.ChkUseUSNBasedTracking = New System.Windows.Forms.CheckBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.chkPreserveSourceContainerNames = New System.Windows.Forms.CheckBox()
        Me.UltraTabPageControl13 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtPreScriptParameters = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtPreScriptEngine = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtPreScriptFile = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.cmdShowPreParameters = New System.Windows.Forms.Button()
        Me.cmdBrowseforPreScript = New System.Windows.Forms.Button()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.chkWaitForPreScripting = New System.Windows.Forms.CheckBox()
        Me.chkRunPreScript = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtPostScriptParameters = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtPostScriptEngine = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtPostScriptFile = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.CmdShowPostParameters = New System.Windows.Forms.Button()
        Me.CmdBrowseForPostScript = New System.Windows.Forms.Button()
        Me.chkWaitforPostScript = New System.Windows.Forms.CheckBox()
        Me.chkRunPostScript = New System.Windows.Forms.CheckBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.KryptonLabel7 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel8 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel9 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtPostJobScriptParameters = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtPostJobScriptEngine = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtPostJobScriptFile = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.CmdBrowseForPostJobScript = New System.Windows.Forms.Button()
        Me.chkWaitforPostJobScript = New System.Windows.Forms.CheckBox()
        Me.chkRunPostJobScript = New System.Windows.Forms.CheckBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.RdoGroups = New System.Windows.Forms.RadioButton()
        Me.RdoUsers = New System.Windows.Forms.RadioButton()
        Me.txtAgreementName = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UltraGroupBox2 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox()
        Me.CmdBack = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblversion = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnSelectSourceCreds = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblsourceChecks = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TxtSource_LDAP = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TxtSource_Password = New System.Windows.Forms.TextBox()
        Me.TxtSource_Domain = New System.Windows.Forms.TextBox()
        Me.TxtSource_UserName = New System.Windows.Forms.TextBox()
        Me.txtSource_DC = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnSelectTargetCreds = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblTargetChecks = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TxtTaget_LDAP = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtTarget_password = New System.Windows.Forms.TextBox()
        Me.txtTarget_Domain = New System.Windows.Forms.TextBox()
        Me.txtTarget_UserName = New System.Windows.Forms.TextBox()
        Me.txtTarget_DC = New System.Windows.Forms.TextBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.txtoffice365Password = New System.Windows.Forms.TextBox()
        Me.txtOffice365UserName = New System.Windows.Forms.TextBox()
        Me.UltraLabel58 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel54 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel53 = New Infragistics.Win.Misc.UltraLabel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkOnlyDisabledUsers = New System.Windows.Forms.CheckBox()
        Me.chkonlyHiddenfromAddressbook = New System.Windows.Forms.CheckBox()
        Me.chkExcludeDisabledWindows = New System.Windows.Forms.CheckBox()
        Me.chkExcludeHiddenFromAB = New System.Windows.Forms.CheckBox()
        Me.lblTestQuery = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtsourceRoot = New System.Windows.Forms.TextBox()
        Me.UltraLabel21 = New Infragistics.Win.Misc.UltraLabel()
        Me.txtSourceLDAPQueryString = New System.Windows.Forms.TextBox()
        Me.UltraLabel20 = New Infragistics.Win.Misc.UltraLabel()
        Me.CmdTest = New Infragistics.Win.Misc.UltraButton()
        Me.butBrowseforSourceRoot = New Infragistics.Win.Misc.UltraButton()
        Me.UltraLabel22 = New Infragistics.Win.Misc.UltraLabel()
        Me.lbl3453 = New Infragistics.Win.Misc.UltraLabel()
        Me.cbosourceSearchScope = New System.Windows.Forms.ComboBox()
        Me.cboSourceSearchType = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblLinkDisabled = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txttargetLDAPPAth = New System.Windows.Forms.TextBox()
        Me.cboTargetObjectType = New System.Windows.Forms.ComboBox()
        Me.UltraLabel24 = New Infragistics.Win.Misc.UltraLabel()
        Me.cboLinkAttribute = New System.Windows.Forms.ComboBox()
        Me.UltraLabel23 = New Infragistics.Win.Misc.UltraLabel()
        Me.ButBrowseForNewTargetContiner = New Infragistics.Win.Misc.UltraButton()
        Me.UltraLabel15 = New Infragistics.Win.Misc.UltraLabel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage2 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.UltraTabPageControl7 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtTargetSMTPNamesapce = New System.Windows.Forms.TextBox()
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel()
        Me.chkEnableCoexistance = New System.Windows.Forms.CheckBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.UltraTabPageControl8 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ChkRunInWhatIfMode = New System.Windows.Forms.CheckBox()
        Me.ChkExecuteNow = New System.Windows.Forms.CheckBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.UltraTab1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Ex2007MgmtRuntimeCodeExecutionManager = New Ellerix.CommonClasses.RuntimeCodeExecutionManager(Me.components)
        Me.UltraTabPageControl9.SuspendLayout()
        Me.UltraTabPageControl11.SuspendLayout()
        Me.UltraTabPageControl12.SuspendLayout()
        Me.UltraTabPageControl10.SuspendLayout()
        Me.UltraTabPageControl13.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TxtSource_LDAP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.TxtTaget_LDAP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.UltraTabPageControl5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        CType(Me.UltraTabControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl2.SuspendLayout()
        Me.UltraTabPageControl7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.UltraTabPageControl8.SuspendLayout()
        CType(Me.UltraTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTab1.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl9
        '
        Me.UltraTabPageControl9.Controls.Add(Me.rdomergetarget)
        Me.UltraTabPageControl9.Controls.Add(Me.cmdBrowseForMailstore)
        Me.UltraTabPageControl9.Controls.Add(Me.chkUpdateSourceWithX500)
        Me.UltraTabPageControl9.Controls.Add(Me.ChkOverrideDefaultMailstore)
        Me.UltraTabPageControl9.Controls.Add(Me.chkDeleteAndRecreate)
        Me.UltraTabPageControl9.Controls.Add(Me.chkuseRUS)
        Me.UltraTabPageControl9.Controls.Add(Me.rdoDontCreateOnCollision)
        Me.UltraTabPageControl9.Controls.Add(Me.txtMailboxStoreOverride)
        Me.UltraTabPageControl9.Location = New System.Drawing.Point(1, 23)
        Me.UltraTabPageControl9.Name = "UltraTabPageControl9"
        Me.UltraTabPageControl9.Size = New System.Drawing.Size(598, 216)
        '
        'rdomergetarget
        '
        Me.rdomergetarget.AutoSize = True
        Me.rdomergetarget.BackColor = System.Drawing.Color.Transparent
        Me.rdomergetarget.Enabled = False
        Me.rdomergetarget.Location = New System.Drawing.Point(11, 42)
        Me.rdomergetarget.Name = "rdomergetarget"
        Me.rdomergetarget.Size = New System.Drawing.Size(500, 18)
        Me.rdomergetarget.TabIndex = 34
        Me.rdomergetarget.TabStop = True
        Me.rdomergetarget.Text = "On source to target collision merge source object with existing target only if th" & _
    "e same object class."
        Me.ToolTip1.SetToolTip(Me.rdomergetarget, "This option is disabled in the wizard and can only be enabled via right click menu" & _
                " in the Agreements Manager.")
        Me.rdomergetarget.UseVisualStyleBackColor = False
        '
        'cmdBrowseForMailstore
        '
        Me.cmdBrowseForMailstore.Enabled = False
        Me.cmdBrowseForMailstore.Location = New System.Drawing.Point(521, 178)
        Me.cmdBrowseForMailstore.Name = "cmdBrowseForMailstore"
        Me.cmdBrowseForMailstore.Size = New System.Drawing.Size(34, 22)
        Me.cmdBrowseForMailstore.TabIndex = 31
        Me.cmdBrowseForMailstore.Text = "..."
        Me.cmdBrowseForMailstore.UseVisualStyleBackColor = True
        '
        'chkUpdateSourceWithX500
        '
        Me.chkUpdateSourceWithX500.AutoSize = True
        Me.chkUpdateSourceWithX500.BackColor = System.Drawing.Color.Transparent
        Me.chkUpdateSourceWithX500.Location = New System.Drawing.Point(11, 122)
        Me.chkUpdateSourceWithX500.Name = "chkUpdateSourceWithX500"
        Me.chkUpdateSourceWithX500.Size = New System.Drawing.Size(280, 18)
        Me.chkUpdateSourceWithX500.TabIndex = 1
        Me.chkUpdateSourceWithX500.Text = "Update source object with X500 address from target"
        Me.chkUpdateSourceWithX500.UseVisualStyleBackColor = False
        '
        'ChkOverrideDefaultMailstore
        '
        Me.ChkOverrideDefaultMailstore.AutoSize = True
        Me.ChkOverrideDefaultMailstore.BackColor = System.Drawing.Color.Transparent
        Me.ChkOverrideDefaultMailstore.Location = New System.Drawing.Point(11, 149)
        Me.ChkOverrideDefaultMailstore.Name = "ChkOverrideDefaultMailstore"
        Me.ChkOverrideDefaultMailstore.Size = New System.Drawing.Size(229, 18)
        Me.ChkOverrideDefaultMailstore.TabIndex = 29
        Me.ChkOverrideDefaultMailstore.Text = "Override default mailbox store assignment"
        Me.ToolTip1.SetToolTip(Me.ChkOverrideDefaultMailstore, "By default, all mailbox objects being provisioned on the target will get a system " & _
                "selected mailbox store unless you specify a target database")
        Me.ChkOverrideDefaultMailstore.UseVisualStyleBackColor = False
        '
        'chkDeleteAndRecreate
        '
        Me.chkDeleteAndRecreate.AutoSize = True
        Me.chkDeleteAndRecreate.BackColor = System.Drawing.Color.Transparent
        Me.chkDeleteAndRecreate.Location = New System.Drawing.Point(11, 97)
        Me.chkDeleteAndRecreate.Name = "chkDeleteAndRecreate"
        Me.chkDeleteAndRecreate.Size = New System.Drawing.Size(505, 18)
        Me.chkDeleteAndRecreate.TabIndex = 26
        Me.chkDeleteAndRecreate.Text = "Delete and recreate objects created using Collaboration Suite for Exchange (Full " & _
    "resynchronization)"
        Me.ToolTip1.SetToolTip(Me.chkDeleteAndRecreate, "If checked, the application will delete any target objects that have been created " & _
                "by the application and recreate them on the next run.")
        Me.chkDeleteAndRecreate.UseVisualStyleBackColor = False
        '
        'chkuseRUS
        '
        Me.chkuseRUS.AutoSize = True
        Me.chkuseRUS.BackColor = System.Drawing.Color.Transparent
        Me.chkuseRUS.Location = New System.Drawing.Point(11, 72)
        Me.chkuseRUS.Name = "chkuseRUS"
        Me.chkuseRUS.Size = New System.Drawing.Size(365, 18)
        Me.chkuseRUS.TabIndex = 32
        Me.chkuseRUS.Text = "Automatically update e-mail addresses based on e-mail address policy"
        Me.ToolTip1.SetToolTip(Me.chkuseRUS, "If checked, Exchange can update the e-mail addresses based on configured e-mail a" & _
                "ddress policies. If unchecked, Exchange will not update e-mail addresses.")
        Me.chkuseRUS.UseVisualStyleBackColor = False
        '
        'rdoDontCreateOnCollision
        '
        Me.rdoDontCreateOnCollision.AutoSize = True
        Me.rdoDontCreateOnCollision.BackColor = System.Drawing.Color.Transparent
        Me.rdoDontCreateOnCollision.Location = New System.Drawing.Point(11, 18)
        Me.rdoDontCreateOnCollision.Name = "rdoDontCreateOnCollision"
        Me.rdoDontCreateOnCollision.Size = New System.Drawing.Size(262, 18)
        Me.rdoDontCreateOnCollision.TabIndex = 33
        Me.rdoDontCreateOnCollision.TabStop = True
        Me.rdoDontCreateOnCollision.Text = "Don't create new objects in the target on collision"
        Me.ToolTip1.SetToolTip(Me.rdoDontCreateOnCollision, resources.GetString("rdoDontCreateOnCollision.ToolTip"))
        Me.rdoDontCreateOnCollision.UseVisualStyleBackColor = False
        '
        'txtMailboxStoreOverride
        '
        Me.txtMailboxStoreOverride.Location = New System.Drawing.Point(34, 178)
        Me.txtMailboxStoreOverride.Name = "txtMailboxStoreOverride"
        Me.txtMailboxStoreOverride.ReadOnly = True
        Me.txtMailboxStoreOverride.Size = New System.Drawing.Size(481, 20)
        Me.txtMailboxStoreOverride.TabIndex = 30
        '
        'UltraTabPageControl11
        '
        Me.UltraTabPageControl11.Controls.Add(Me.Label37)
        Me.UltraTabPageControl11.Controls.Add(Me.ChkSourceGroupIsAuth)
        Me.UltraTabPageControl11.Controls.Add(Me.chkPrePostSamAccountName)
        Me.UltraTabPageControl11.Controls.Add(Me.txtsuffix)
        Me.UltraTabPageControl11.Controls.Add(Me.txtprefix)
        Me.UltraTabPageControl11.Controls.Add(Me.ChkPreserveLimits)
        Me.UltraTabPageControl11.Controls.Add(Me.ChkPreserveRestrictions)
        Me.UltraTabPageControl11.Controls.Add(Me.ChkPreserveManager)
        Me.UltraTabPageControl11.Controls.Add(Me.ChkRenameSuffix)
        Me.UltraTabPageControl11.Controls.Add(Me.chkRenamePrefix)
        Me.UltraTabPageControl11.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl11.Name = "UltraTabPageControl11"
        Me.UltraTabPageControl11.Size = New System.Drawing.Size(598, 216)
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(48, 141)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(532, 58)
        Me.Label37.TabIndex = 16
        Me.Label37.Text = resources.GetString("Label37.Text")
        '
        'ChkSourceGroupIsAuth
        '
        Me.ChkSourceGroupIsAuth.AutoSize = True
        Me.ChkSourceGroupIsAuth.BackColor = System.Drawing.Color.White
        Me.ChkSourceGroupIsAuth.Location = New System.Drawing.Point(27, 119)
        Me.ChkSourceGroupIsAuth.Name = "ChkSourceGroupIsAuth"
        Me.ChkSourceGroupIsAuth.Size = New System.Drawing.Size(265, 18)
        Me.ChkSourceGroupIsAuth.TabIndex = 15
        Me.ChkSourceGroupIsAuth.Text = "Source group is authoritive for group membership"
        Me.ChkSourceGroupIsAuth.UseVisualStyleBackColor = False
        '
        'chkPrePostSamAccountName
        '
        Me.chkPrePostSamAccountName.AutoSize = True
        Me.chkPrePostSamAccountName.BackColor = System.Drawing.Color.Transparent
        Me.chkPrePostSamAccountName.Location = New System.Drawing.Point(48, 66)
        Me.chkPrePostSamAccountName.Name = "chkPrePostSamAccountName"
        Me.chkPrePostSamAccountName.Size = New System.Drawing.Size(255, 18)
        Me.chkPrePostSamAccountName.TabIndex = 14
        Me.chkPrePostSamAccountName.Text = "Apply Prefix and/or Suffix to SamAccountName"
        Me.chkPrePostSamAccountName.UseVisualStyleBackColor = False
        '
        'txtsuffix
        '
        Me.txtsuffix.Enabled = False
        Me.txtsuffix.Location = New System.Drawing.Point(174, 40)
        Me.txtsuffix.Name = "txtsuffix"
        Me.txtsuffix.Size = New System.Drawing.Size(370, 20)
        Me.txtsuffix.TabIndex = 7
        '
        'txtprefix
        '
        Me.txtprefix.Enabled = False
        Me.txtprefix.Location = New System.Drawing.Point(174, 15)
        Me.txtprefix.Name = "txtprefix"
        Me.txtprefix.Size = New System.Drawing.Size(370, 20)
        Me.txtprefix.TabIndex = 6
        '
        'ChkPreserveLimits
        '
        Me.ChkPreserveLimits.AutoSize = True
        Me.ChkPreserveLimits.BackColor = System.Drawing.Color.White
        Me.ChkPreserveLimits.Location = New System.Drawing.Point(408, 92)
        Me.ChkPreserveLimits.Name = "ChkPreserveLimits"
        Me.ChkPreserveLimits.Size = New System.Drawing.Size(160, 18)
        Me.ChkPreserveLimits.TabIndex = 4
        Me.ChkPreserveLimits.Text = "Preserve group limits, if any"
        Me.ChkPreserveLimits.UseVisualStyleBackColor = False
        '
        'ChkPreserveRestrictions
        '
        Me.ChkPreserveRestrictions.AutoSize = True
        Me.ChkPreserveRestrictions.BackColor = System.Drawing.Color.White
        Me.ChkPreserveRestrictions.Location = New System.Drawing.Point(211, 92)
        Me.ChkPreserveRestrictions.Name = "ChkPreserveRestrictions"
        Me.ChkPreserveRestrictions.Size = New System.Drawing.Size(191, 18)
        Me.ChkPreserveRestrictions.TabIndex = 3
        Me.ChkPreserveRestrictions.Text = "Preserve group restrictions, if any"
        Me.ChkPreserveRestrictions.UseVisualStyleBackColor = False
        '
        'ChkPreserveManager
        '
        Me.ChkPreserveManager.AutoSize = True
        Me.ChkPreserveManager.BackColor = System.Drawing.Color.White
        Me.ChkPreserveManager.Location = New System.Drawing.Point(27, 92)
        Me.ChkPreserveManager.Name = "ChkPreserveManager"
        Me.ChkPreserveManager.Size = New System.Drawing.Size(178, 18)
        Me.ChkPreserveManager.TabIndex = 2
        Me.ChkPreserveManager.Text = "Preserve group manager, if any"
        Me.ChkPreserveManager.UseVisualStyleBackColor = False
        '
        'ChkRenameSuffix
        '
        Me.ChkRenameSuffix.BackColor = System.Drawing.Color.White
        Me.ChkRenameSuffix.Location = New System.Drawing.Point(27, 41)
        Me.ChkRenameSuffix.Name = "ChkRenameSuffix"
        Me.ChkRenameSuffix.Size = New System.Drawing.Size(141, 20)
        Me.ChkRenameSuffix.TabIndex = 1
        Me.ChkRenameSuffix.Text = "Rename with a suffix:"
        Me.ChkRenameSuffix.UseVisualStyleBackColor = False
        '
        'chkRenamePrefix
        '
        Me.chkRenamePrefix.BackColor = System.Drawing.Color.White
        Me.chkRenamePrefix.Location = New System.Drawing.Point(27, 16)
        Me.chkRenamePrefix.Name = "chkRenamePrefix"
        Me.chkRenamePrefix.Size = New System.Drawing.Size(141, 20)
        Me.chkRenamePrefix.TabIndex = 0
        Me.chkRenamePrefix.Text = "Rename with a prefix:"
        Me.chkRenamePrefix.UseVisualStyleBackColor = False
        '
        'UltraTabPageControl12
        '
        Me.UltraTabPageControl12.Controls.Add(Me.chkPrePostSamAccountName_User)
        Me.UltraTabPageControl12.Controls.Add(Me.Label33)
        Me.UltraTabPageControl12.Controls.Add(Me.txtsuffix_User)
        Me.UltraTabPageControl12.Controls.Add(Me.txtprefix_user)
        Me.UltraTabPageControl12.Controls.Add(Me.chkrenamewithsuffix_user)
        Me.UltraTabPageControl12.Controls.Add(Me.chkrenamewithprefix_user)
        Me.UltraTabPageControl12.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl12.Name = "UltraTabPageControl12"
        Me.UltraTabPageControl12.Size = New System.Drawing.Size(598, 216)
        '
        'chkPrePostSamAccountName_User
        '
        Me.chkPrePostSamAccountName_User.AutoSize = True
        Me.chkPrePostSamAccountName_User.BackColor = System.Drawing.Color.Transparent
        Me.chkPrePostSamAccountName_User.Location = New System.Drawing.Point(38, 69)
        Me.chkPrePostSamAccountName_User.Name = "chkPrePostSamAccountName_User"
        Me.chkPrePostSamAccountName_User.Size = New System.Drawing.Size(255, 18)
        Me.chkPrePostSamAccountName_User.TabIndex = 13
        Me.chkPrePostSamAccountName_User.Text = "Apply Prefix and/or Suffix to SamAccountName"
        Me.chkPrePostSamAccountName_User.UseVisualStyleBackColor = False
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Location = New System.Drawing.Point(18, 95)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(520, 38)
        Me.Label33.TabIndex = 12
        Me.Label33.Tag = "Rename with a prefix or suffix will apply to the following properties: SamAccount" & _
    "Name, CN, displayName, and displayNamePrintable."
        Me.Label33.Text = "Rename with a prefix or suffix will apply to the following properties: SamAccount" & _
    "Name, CN, displayName, and displayNamePrintable."
        '
        'txtsuffix_User
        '
        Me.txtsuffix_User.Enabled = False
        Me.txtsuffix_User.Location = New System.Drawing.Point(168, 43)
        Me.txtsuffix_User.Name = "txtsuffix_User"
        Me.txtsuffix_User.Size = New System.Drawing.Size(370, 20)
        Me.txtsuffix_User.TabIndex = 11
        '
        'txtprefix_user
        '
        Me.txtprefix_user.Enabled = False
        Me.txtprefix_user.Location = New System.Drawing.Point(168, 18)
        Me.txtprefix_user.Name = "txtprefix_user"
        Me.txtprefix_user.Size = New System.Drawing.Size(370, 20)
        Me.txtprefix_user.TabIndex = 10
        '
        'chkrenamewithsuffix_user
        '
        Me.chkrenamewithsuffix_user.BackColor = System.Drawing.Color.White
        Me.chkrenamewithsuffix_user.Location = New System.Drawing.Point(21, 43)
        Me.chkrenamewithsuffix_user.Name = "chkrenamewithsuffix_user"
        Me.chkrenamewithsuffix_user.Size = New System.Drawing.Size(141, 20)
        Me.chkrenamewithsuffix_user.TabIndex = 9
        Me.chkrenamewithsuffix_user.Text = "Rename with a suffix:"
        Me.chkrenamewithsuffix_user.UseVisualStyleBackColor = False
        '
        'chkrenamewithprefix_user
        '
        Me.chkrenamewithprefix_user.BackColor = System.Drawing.Color.White
        Me.chkrenamewithprefix_user.Location = New System.Drawing.Point(21, 18)
        Me.chkrenamewithprefix_user.Name = "chkrenamewithprefix_user"
        Me.chkrenamewithprefix_user.Size = New System.Drawing.Size(141, 20)
        Me.chkrenamewithprefix_user.TabIndex = 8
        Me.chkrenamewithprefix_user.Text = "Rename with a prefix:"
        Me.chkrenamewithprefix_user.UseVisualStyleBackColor = False
        '
        'UltraTabPageControl10
        '
        Me.UltraTabPageControl10.Controls.Add(Me.Label38)
        Me.UltraTabPageControl10.Controls.Add(Me.ChkUseUSNBasedTracking)
        Me.UltraTabPageControl10.Controls.Add(Me.Label31)
        Me.UltraTabPageControl10.Controls.Add(Me.chkPreserveSourceContainerNames)
        Me.UltraTabPageControl10.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl10.Name = "UltraTabPageControl10"
        Me.UltraTabPageControl10.Size = New System.Drawing.Size(598, 216)
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.Color.Transparent
        Me.Label38.Location = New System.Drawing.Point(38, 36)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(550, 85)
        Me.Label38.TabIndex = 3
        Me.Label38.Text = resources.GetString("Label38.Text")
        '
        'ChkUseUSNBasedTracking
        '
        Me.ChkUseUSNBasedTracking.AutoSize = True
        Me.ChkUseUSNBasedTracking.BackColor = System.Drawing.Color.Transparent
        Me.ChkUseUSNBasedTracking.Location = New System.Drawing.Point(16, 15)
        Me.ChkUseUSNBasedTracking.Name = "ChkUseUSNBasedTracking"
        Me.ChkUseUSNBasedTracking.Size = New System.Drawing.Size(249, 18)
        Me.ChkUseUSNBasedTracking.TabIndex = 2
        Me.ChkUseUSNBasedTracking.Text = "Use USN (uSNChanged) based object tracking"
        Me.ChkUseUSNBasedTracking.UseVisualStyleBackColor = False
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.Location = New System.Drawing.Point(38, 153)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(550, 50)
        Me.Label31.TabIndex = 1
        Me.Label31.Text = resources.GetString("Label31.Text")
        '
        'chkPreserveSourceContainerNames
        '
        Me.chkPreserveSourceContainerNames.AutoSize = True
        Me.chkPreserveSourceContainerNames.BackColor = System.Drawing.Color.Transparent
        Me.chkPreserveSourceContainerNames.Location = New System.Drawing.Point(16, 132)
        Me.chkPreserveSourceContainerNames.Name = "chkPreserveSourceContainerNames"
        Me.chkPreserveSourceContainerNames.Size = New System.Drawing.Size(302, 18)
        Me.chkPreserveSourceContainerNames.TabIndex = 0
        Me.chkPreserveSourceContainerNames.Text = "Preserve source object container names for new objects"
        Me.chkPreserveSourceContainerNames.UseVisualStyleBackColor = False
        '
        'UltraTabPageControl13
        '
        Me.UltraTabPageControl13.Controls.Add(Me.TabControl1)
        Me.UltraTabPageControl13.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl13.Name = "UltraTabPageControl13"
        Me.UltraTabPageControl13.Padding = New System.Windows.Forms.Padding(7)
        Me.UltraTabPageControl13.Size = New System.Drawing.Size(598, 216)
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(7, 7)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(584, 202)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Controls.Add(Me.KryptonLabel3)
        Me.TabPage1.Controls.Add(Me.KryptonLabel2)
        Me.TabPage1.Controls.Add(Me.KryptonLabel1)
        Me.TabPage1.Controls.Add(Me.txtPreScriptParameters)
        Me.TabPage1.Controls.Add(Me.txtPreScriptEngine)
        Me.TabPage1.Controls.Add(Me.txtPreScriptFile)
        Me.TabPage1.Controls.Add(Me.cmdShowPreParameters)
        Me.TabPage1.Controls.Add(Me.cmdBrowseforPreScript)
        Me.TabPage1.Controls.Add(Me.Label34)
        Me.TabPage1.Controls.Add(Me.chkWaitForPreScripting)
        Me.TabPage1.Controls.Add(Me.chkRunPreScript)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(576, 175)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Pre-Object Script"
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.Location = New System.Drawing.Point(5, 113)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(109, 20)
        Me.KryptonLabel3.TabIndex = 10
        Me.KryptonLabel3.Values.Text = "Script parameters:"
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.Location = New System.Drawing.Point(5, 87)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(85, 20)
        Me.KryptonLabel2.TabIndex = 9
        Me.KryptonLabel2.Values.Text = "Script engine:"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.Location = New System.Drawing.Point(5, 61)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(64, 20)
        Me.KryptonLabel1.TabIndex = 8
        Me.KryptonLabel1.Values.Text = "Script file:"
        '
        'txtPreScriptParameters
        '
        Me.txtPreScriptParameters.Location = New System.Drawing.Point(117, 113)
        Me.txtPreScriptParameters.Name = "txtPreScriptParameters"
        Me.txtPreScriptParameters.Size = New System.Drawing.Size(453, 20)
        Me.txtPreScriptParameters.TabIndex = 7
        '
        'txtPreScriptEngine
        '
        Me.txtPreScriptEngine.Location = New System.Drawing.Point(117, 87)
        Me.txtPreScriptEngine.Name = "txtPreScriptEngine"
        Me.txtPreScriptEngine.ReadOnly = True
        Me.txtPreScriptEngine.Size = New System.Drawing.Size(376, 20)
        Me.txtPreScriptEngine.TabIndex = 6
        '
        'txtPreScriptFile
        '
        Me.txtPreScriptFile.Location = New System.Drawing.Point(117, 61)
        Me.txtPreScriptFile.Name = "txtPreScriptFile"
        Me.txtPreScriptFile.ReadOnly = True
        Me.txtPreScriptFile.Size = New System.Drawing.Size(376, 20)
        Me.txtPreScriptFile.TabIndex = 5
        '
        'cmdShowPreParameters
        '
        Me.cmdShowPreParameters.Location = New System.Drawing.Point(459, 138)
        Me.cmdShowPreParameters.Name = "cmdShowPreParameters"
        Me.cmdShowPreParameters.Size = New System.Drawing.Size(111, 23)
        Me.cmdShowPreParameters.TabIndex = 4
        Me.cmdShowPreParameters.Text = "&Show Parameters"
        Me.cmdShowPreParameters.UseVisualStyleBackColor = True
        '
        'cmdBrowseforPreScript
        '
        Me.cmdBrowseforPreScript.Location = New System.Drawing.Point(495, 60)
        Me.cmdBrowseforPreScript.Name = "cmdBrowseforPreScript"
        Me.cmdBrowseforPreScript.Size = New System.Drawing.Size(75, 23)
        Me.cmdBrowseforPreScript.TabIndex = 3
        Me.cmdBrowseforPreScript.Text = "&Browse"
        Me.cmdBrowseforPreScript.UseVisualStyleBackColor = True
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Image = Global.My.Resources.Resources.Info
        Me.Label34.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label34.Location = New System.Drawing.Point(6, 9)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(385, 14)
        Me.Label34.TabIndex = 2
        Me.Label34.Text = "     This script will execute before each object is processed by this agreement."
        '
        'chkWaitForPreScripting
        '
        Me.chkWaitForPreScripting.AutoSize = True
        Me.chkWaitForPreScripting.Location = New System.Drawing.Point(9, 143)
        Me.chkWaitForPreScripting.Name = "chkWaitForPreScripting"
        Me.chkWaitForPreScripting.Size = New System.Drawing.Size(235, 18)
        Me.chkWaitForPreScripting.TabIndex = 1
        Me.chkWaitForPreScripting.Text = "Wait for script to execute before continuing"
        Me.chkWaitForPreScripting.UseVisualStyleBackColor = True
        '
        'chkRunPreScript
        '
        Me.chkRunPreScript.AutoSize = True
        Me.chkRunPreScript.Location = New System.Drawing.Point(9, 32)
        Me.chkRunPreScript.Name = "chkRunPreScript"
        Me.chkRunPreScript.Size = New System.Drawing.Size(130, 18)
        Me.chkRunPreScript.TabIndex = 0
        Me.chkRunPreScript.Text = "Run Pre-Object Script"
        Me.chkRunPreScript.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.White
        Me.TabPage2.Controls.Add(Me.KryptonLabel4)
        Me.TabPage2.Controls.Add(Me.KryptonLabel5)
        Me.TabPage2.Controls.Add(Me.KryptonLabel6)
        Me.TabPage2.Controls.Add(Me.txtPostScriptParameters)
        Me.TabPage2.Controls.Add(Me.txtPostScriptEngine)
        Me.TabPage2.Controls.Add(Me.txtPostScriptFile)
        Me.TabPage2.Controls.Add(Me.CmdShowPostParameters)
        Me.TabPage2.Controls.Add(Me.CmdBrowseForPostScript)
        Me.TabPage2.Controls.Add(Me.chkWaitforPostScript)
        Me.TabPage2.Controls.Add(Me.chkRunPostScript)
        Me.TabPage2.Controls.Add(Me.Label35)
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(576, 175)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Post-Object Script"
        '
        'KryptonLabel4
        '
        Me.KryptonLabel4.Location = New System.Drawing.Point(5, 114)
        Me.KryptonLabel4.Name = "KryptonLabel4"
        Me.KryptonLabel4.Size = New System.Drawing.Size(109, 20)
        Me.KryptonLabel4.TabIndex = 21
        Me.KryptonLabel4.Values.Text = "Script parameters:"
        '
        'KryptonLabel5
        '
        Me.KryptonLabel5.Location = New System.Drawing.Point(5, 88)
        Me.KryptonLabel5.Name = "KryptonLabel5"
        Me.KryptonLabel5.Size = New System.Drawing.Size(85, 20)
        Me.KryptonLabel5.TabIndex = 20
        Me.KryptonLabel5.Values.Text = "Script engine:"
        '
        'KryptonLabel6
        '
        Me.KryptonLabel6.Location = New System.Drawing.Point(5, 62)
        Me.KryptonLabel6.Name = "KryptonLabel6"
        Me.KryptonLabel6.Size = New System.Drawing.Size(64, 20)
        Me.KryptonLabel6.TabIndex = 19
        Me.KryptonLabel6.Values.Text = "Script file:"
        '
        'txtPostScriptParameters
        '
        Me.txtPostScriptParameters.Location = New System.Drawing.Point(117, 114)
        Me.txtPostScriptParameters.Name = "txtPostScriptParameters"
        Me.txtPostScriptParameters.Size = New System.Drawing.Size(453, 20)
        Me.txtPostScriptParameters.TabIndex = 18
        '
        'txtPostScriptEngine
        '
        Me.txtPostScriptEngine.Location = New System.Drawing.Point(117, 88)
        Me.txtPostScriptEngine.Name = "txtPostScriptEngine"
        Me.txtPostScriptEngine.ReadOnly = True
        Me.txtPostScriptEngine.Size = New System.Drawing.Size(376, 20)
        Me.txtPostScriptEngine.TabIndex = 17
        '
        'txtPostScriptFile
        '
        Me.txtPostScriptFile.Location = New System.Drawing.Point(117, 62)
        Me.txtPostScriptFile.Name = "txtPostScriptFile"
        Me.txtPostScriptFile.ReadOnly = True
        Me.txtPostScriptFile.Size = New System.Drawing.Size(376, 20)
        Me.txtPostScriptFile.TabIndex = 16
        '
        'CmdShowPostParameters
        '
        Me.CmdShowPostParameters.Location = New System.Drawing.Point(459, 139)
        Me.CmdShowPostParameters.Name = "CmdShowPostParameters"
        Me.CmdShowPostParameters.Size = New System.Drawing.Size(111, 23)
        Me.CmdShowPostParameters.TabIndex = 15
        Me.CmdShowPostParameters.Text = "&Show Parameters"
        Me.CmdShowPostParameters.UseVisualStyleBackColor = True
        '
        'CmdBrowseForPostScript
        '
        Me.CmdBrowseForPostScript.Location = New System.Drawing.Point(495, 61)
        Me.CmdBrowseForPostScript.Name = "CmdBrowseForPostScript"
        Me.CmdBrowseForPostScript.Size = New System.Drawing.Size(75, 23)
        Me.CmdBrowseForPostScript.TabIndex = 14
        Me.CmdBrowseForPostScript.Text = "&Browse"
        Me.CmdBrowseForPostScript.UseVisualStyleBackColor = True
        '
        'chkWaitforPostScript
        '
        Me.chkWaitforPostScript.AutoSize = True
        Me.chkWaitforPostScript.Location = New System.Drawing.Point(9, 144)
        Me.chkWaitforPostScript.Name = "chkWaitforPostScript"
        Me.chkWaitforPostScript.Size = New System.Drawing.Size(235, 18)
        Me.chkWaitforPostScript.TabIndex = 12
        Me.chkWaitforPostScript.Text = "Wait for script to execute before continuing"
        Me.chkWaitforPostScript.UseVisualStyleBackColor = True
        '
        'chkRunPostScript
        '
        Me.chkRunPostScript.AutoSize = True
        Me.chkRunPostScript.Location = New System.Drawing.Point(9, 33)
        Me.chkRunPostScript.Name = "chkRunPostScript"
        Me.chkRunPostScript.Size = New System.Drawing.Size(135, 18)
        Me.chkRunPostScript.TabIndex = 11
        Me.chkRunPostScript.Text = "Run Post-Object Script"
        Me.chkRunPostScript.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Image = Global.My.Resources.Resources.Info
        Me.Label35.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label35.Location = New System.Drawing.Point(6, 10)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(376, 14)
        Me.Label35.TabIndex = 13
        Me.Label35.Text = "     This script will execute after each object is processed by this agreement."
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.White
        Me.TabPage3.Controls.Add(Me.KryptonLabel7)
        Me.TabPage3.Controls.Add(Me.KryptonLabel8)
        Me.TabPage3.Controls.Add(Me.KryptonLabel9)
        Me.TabPage3.Controls.Add(Me.txtPostJobScriptParameters)
        Me.TabPage3.Controls.Add(Me.txtPostJobScriptEngine)
        Me.TabPage3.Controls.Add(Me.txtPostJobScriptFile)
        Me.TabPage3.Controls.Add(Me.CmdBrowseForPostJobScript)
        Me.TabPage3.Controls.Add(Me.chkWaitforPostJobScript)
        Me.TabPage3.Controls.Add(Me.chkRunPostJobScript)
        Me.TabPage3.Controls.Add(Me.Label36)
        Me.TabPage3.Location = New System.Drawing.Point(4, 23)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(576, 175)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Post-Job Script"
        '
        'KryptonLabel7
        '
        Me.KryptonLabel7.Location = New System.Drawing.Point(6, 115)
        Me.KryptonLabel7.Name = "KryptonLabel7"
        Me.KryptonLabel7.Size = New System.Drawing.Size(109, 20)
        Me.KryptonLabel7.TabIndex = 32
        Me.KryptonLabel7.Values.Text = "Script parameters:"
        '
        'KryptonLabel8
        '
        Me.KryptonLabel8.Location = New System.Drawing.Point(6, 89)
        Me.KryptonLabel8.Name = "KryptonLabel8"
        Me.KryptonLabel8.Size = New System.Drawing.Size(85, 20)
        Me.KryptonLabel8.TabIndex = 31
        Me.KryptonLabel8.Values.Text = "Script engine:"
        '
        'KryptonLabel9
        '
        Me.KryptonLabel9.Location = New System.Drawing.Point(6, 63)
        Me.KryptonLabel9.Name = "KryptonLabel9"
        Me.KryptonLabel9.Size = New System.Drawing.Size(64, 20)
        Me.KryptonLabel9.TabIndex = 30
        Me.KryptonLabel9.Values.Text = "Script file:"
        '
        'txtPostJobScriptParameters
        '
        Me.txtPostJobScriptParameters.Location = New System.Drawing.Point(118, 115)
        Me.txtPostJobScriptParameters.Name = "txtPostJobScriptParameters"
        Me.txtPostJobScriptParameters.Size = New System.Drawing.Size(453, 20)
        Me.txtPostJobScriptParameters.TabIndex = 29
        '
        'txtPostJobScriptEngine
        '
        Me.txtPostJobScriptEngine.Location = New System.Drawing.Point(118, 89)
        Me.txtPostJobScriptEngine.Name = "txtPostJobScriptEngine"
        Me.txtPostJobScriptEngine.ReadOnly = True
        Me.txtPostJobScriptEngine.Size = New System.Drawing.Size(376, 20)
        Me.txtPostJobScriptEngine.TabIndex = 28
        '
        'txtPostJobScriptFile
        '
        Me.txtPostJobScriptFile.Location = New System.Drawing.Point(118, 63)
        Me.txtPostJobScriptFile.Name = "txtPostJobScriptFile"
        Me.txtPostJobScriptFile.ReadOnly = True
        Me.txtPostJobScriptFile.Size = New System.Drawing.Size(376, 20)
        Me.txtPostJobScriptFile.TabIndex = 27
        '
        'CmdBrowseForPostJobScript
        '
        Me.CmdBrowseForPostJobScript.Location = New System.Drawing.Point(496, 62)
        Me.CmdBrowseForPostJobScript.Name = "CmdBrowseForPostJobScript"
        Me.CmdBrowseForPostJobScript.Size = New System.Drawing.Size(75, 23)
        Me.CmdBrowseForPostJobScript.TabIndex = 25
        Me.CmdBrowseForPostJobScript.Text = "&Browse"
        Me.CmdBrowseForPostJobScript.UseVisualStyleBackColor = True
        '
        'chkWaitforPostJobScript
        '
        Me.chkWaitforPostJobScript.AutoSize = True
        Me.chkWaitforPostJobScript.Location = New System.Drawing.Point(10, 145)
        Me.chkWaitforPostJobScript.Name = "chkWaitforPostJobScript"
        Me.chkWaitforPostJobScript.Size = New System.Drawing.Size(235, 18)
        Me.chkWaitforPostJobScript.TabIndex = 23
        Me.chkWaitforPostJobScript.Text = "Wait for script to execute before continuing"
        Me.chkWaitforPostJobScript.UseVisualStyleBackColor = True
        '
        'chkRunPostJobScript
        '
        Me.chkRunPostJobScript.AutoSize = True
        Me.chkRunPostJobScript.Location = New System.Drawing.Point(10, 34)
        Me.chkRunPostJobScript.Name = "chkRunPostJobScript"
        Me.chkRunPostJobScript.Size = New System.Drawing.Size(121, 18)
        Me.chkRunPostJobScript.TabIndex = 22
        Me.chkRunPostJobScript.Text = "Run Post-Job Script"
        Me.chkRunPostJobScript.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Image = Global.My.Resources.Resources.Info
        Me.Label36.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label36.Location = New System.Drawing.Point(7, 11)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(366, 14)
        Me.Label36.TabIndex = 24
        Me.Label36.Text = "     This script will execute after this agreement has completed processing."
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.Label32)
        Me.UltraTabPageControl1.Controls.Add(Me.RdoGroups)
        Me.UltraTabPageControl1.Controls.Add(Me.RdoUsers)
        Me.UltraTabPageControl1.Controls.Add(Me.txtAgreementName)
        Me.UltraTabPageControl1.Controls.Add(Me.Label24)
        Me.UltraTabPageControl1.Controls.Add(Me.Label3)
        Me.UltraTabPageControl1.Controls.Add(Me.Label2)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraGroupBox2)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraGroupBox1)
        Me.UltraTabPageControl1.Controls.Add(Me.Panel2)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(0, 0)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(665, 432)
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(46, 158)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(199, 13)
        Me.Label32.TabIndex = 20
        Me.Label32.Text = "Select the type of this agreement:"
        '
        'RdoGroups
        '
        Me.RdoGroups.AutoSize = True
        Me.RdoGroups.Location = New System.Drawing.Point(348, 183)
        Me.RdoGroups.Name = "RdoGroups"
        Me.RdoGroups.Size = New System.Drawing.Size(123, 18)
        Me.RdoGroups.TabIndex = 19
        Me.RdoGroups.Text = "Mail Enabled Groups"
        Me.RdoGroups.UseVisualStyleBackColor = True
        '
        'RdoUsers
        '
        Me.RdoUsers.AutoSize = True
        Me.RdoUsers.Checked = True
        Me.RdoUsers.Location = New System.Drawing.Point(51, 183)
        Me.RdoUsers.Name = "RdoUsers"
        Me.RdoUsers.Size = New System.Drawing.Size(291, 18)
        Me.RdoUsers.TabIndex = 18
        Me.RdoUsers.TabStop = True
        Me.RdoUsers.Text = "Mailbox enabled users, Mail enabled users, or Contacts"
        Me.RdoUsers.UseVisualStyleBackColor = True
        '
        'txtAgreementName
        '
        Me.txtAgreementName.Location = New System.Drawing.Point(51, 242)
        Me.txtAgreementName.Multiline = True
        Me.txtAgreementName.Name = "txtAgreementName"
        Me.txtAgreementName.Size = New System.Drawing.Size(589, 85)
        Me.txtAgreementName.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.txtAgreementName, "Please specify the agreement description ( i.e. Exchange 2003 to Exchange 2010 Co" & _
                "ntacts)")
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(51, 220)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(386, 13)
        Me.Label24.TabIndex = 17
        Me.Label24.Text = "Agreement Description, please be specific and identify its purpose:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(47, 127)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(254, 14)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Please specify the agreement type and description."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(34, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(189, 19)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Connection agreement:"
        '
        'UltraGroupBox2
        '
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(8, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(126, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance1.BackGradientStyle = CType(13, Infragistics.Win.GradientStyle)
        Me.UltraGroupBox2.Appearance = Appearance1
        Me.UltraGroupBox2.BorderStyle = CType(4, Infragistics.Win.Misc.GroupBoxBorderStyle)
        Me.UltraGroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraGroupBox2.Location = New System.Drawing.Point(0, 80)
        Me.UltraGroupBox2.Name = "UltraGroupBox2"
        Me.UltraGroupBox2.Size = New System.Drawing.Size(665, 2)
        Me.UltraGroupBox2.TabIndex = 8
        '
        'UltraGroupBox1
        '
        Appearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(8, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(126, Byte), Integer))
        Appearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance2.BackGradientStyle = CType(25, Infragistics.Win.GradientStyle)
        Me.UltraGroupBox1.Appearance = Appearance2
        Me.UltraGroupBox1.BorderStyle = CType(13, Infragistics.Win.Misc.GroupBoxBorderStyle)
        Me.UltraGroupBox1.ContentPadding.Right = 2
        Me.UltraGroupBox1.ContentPadding.Top = 2
        Me.UltraGroupBox1.Controls.Add(Me.CmdBack)
        Me.UltraGroupBox1.Controls.Add(Me.cmdNext)
        Me.UltraGroupBox1.Location = New System.Drawing.Point(2, 397)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(662, 30)
        Me.UltraGroupBox1.TabIndex = 7
        '
        'CmdBack
        '
        Me.CmdBack.Dock = System.Windows.Forms.DockStyle.Right
        Me.CmdBack.Enabled = False
        Me.CmdBack.Location = New System.Drawing.Point(507, 2)
        Me.CmdBack.Name = "CmdBack"
        Me.CmdBack.Size = New System.Drawing.Size(75, 25)
        Me.CmdBack.TabIndex = 11
        Me.CmdBack.Text = "< &Back"
        Me.CmdBack.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdNext.Location = New System.Drawing.Point(582, 2)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(75, 25)
        Me.cmdNext.TabIndex = 10
        Me.cmdNext.Text = "&Next >"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.lblversion)
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(665, 80)
        Me.Panel2.TabIndex = 5
        '
        'lblversion
        '
        Me.lblversion.Location = New System.Drawing.Point(381, 62)
        Me.lblversion.Name = "lblversion"
        Me.lblversion.Size = New System.Drawing.Size(200, 13)
        Me.lblversion.TabIndex = 2
        Me.lblversion.Text = "(64 bit) Version: 6.0.0.23"
        Me.lblversion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.My.Resources.Resources.chardevice1
        Me.PictureBox1.Location = New System.Drawing.Point(583, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(70, 73)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Times New Roman", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(284, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Connection Agreement Wizard"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.GroupBox1)
        Me.UltraTabPageControl2.Controls.Add(Me.Label4)
        Me.UltraTabPageControl2.Controls.Add(Me.Label5)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(665, 432)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnSelectSourceCreds)
        Me.GroupBox1.Controls.Add(Me.lblsourceChecks)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.TxtSource_LDAP)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.TxtSource_Password)
        Me.GroupBox1.Controls.Add(Me.TxtSource_Domain)
        Me.GroupBox1.Controls.Add(Me.TxtSource_UserName)
        Me.GroupBox1.Controls.Add(Me.txtSource_DC)
        Me.GroupBox1.Location = New System.Drawing.Point(50, 157)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(568, 193)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Source connection info:"
        '
        'btnSelectSourceCreds
        '
        Me.btnSelectSourceCreds.Location = New System.Drawing.Point(353, 113)
        Me.btnSelectSourceCreds.Name = "btnSelectSourceCreds"
        Me.btnSelectSourceCreds.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.btnSelectSourceCreds.Size = New System.Drawing.Size(181, 25)
        Me.btnSelectSourceCreds.TabIndex = 19
        Me.btnSelectSourceCreds.Values.Image = Global.My.Resources.Resources.ImportfromPUF
        Me.btnSelectSourceCreds.Values.Text = "Select existing credentials"
        '
        'lblsourceChecks
        '
        Me.lblsourceChecks.Location = New System.Drawing.Point(8, 160)
        Me.lblsourceChecks.Name = "lblsourceChecks"
        Me.lblsourceChecks.Size = New System.Drawing.Size(311, 20)
        Me.lblsourceChecks.TabIndex = 18
        Me.lblsourceChecks.Values.ExtraText = "Inspecting environment and credentials"
        Me.lblsourceChecks.Values.Image = Global.My.Resources.Resources.applyfilter
        Me.lblsourceChecks.Values.Text = "Please wait:"
        Me.lblsourceChecks.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(367, 38)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(59, 14)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "LDAP Port:"
        '
        'TxtSource_LDAP
        '
        Me.TxtSource_LDAP.Location = New System.Drawing.Point(442, 31)
        Me.TxtSource_LDAP.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.TxtSource_LDAP.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TxtSource_LDAP.Name = "TxtSource_LDAP"
        Me.TxtSource_LDAP.Size = New System.Drawing.Size(58, 20)
        Me.TxtSource_LDAP.TabIndex = 4
        Me.TxtSource_LDAP.Value = New Decimal(New Integer() {389, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(60, 122)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 14)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Password:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(70, 94)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(45, 14)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Domain:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(58, 62)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 14)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Username:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(25, 34)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 14)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Domain controller:"
        '
        'TxtSource_Password
        '
        Me.TxtSource_Password.Location = New System.Drawing.Point(122, 118)
        Me.TxtSource_Password.Name = "TxtSource_Password"
        Me.TxtSource_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtSource_Password.Size = New System.Drawing.Size(172, 20)
        Me.TxtSource_Password.TabIndex = 3
        '
        'TxtSource_Domain
        '
        Me.TxtSource_Domain.Location = New System.Drawing.Point(122, 90)
        Me.TxtSource_Domain.Name = "TxtSource_Domain"
        Me.TxtSource_Domain.Size = New System.Drawing.Size(172, 20)
        Me.TxtSource_Domain.TabIndex = 2
        '
        'TxtSource_UserName
        '
        Me.TxtSource_UserName.Location = New System.Drawing.Point(122, 59)
        Me.TxtSource_UserName.Name = "TxtSource_UserName"
        Me.TxtSource_UserName.Size = New System.Drawing.Size(172, 20)
        Me.TxtSource_UserName.TabIndex = 1
        '
        'txtSource_DC
        '
        Me.txtSource_DC.Location = New System.Drawing.Point(122, 31)
        Me.txtSource_DC.Name = "txtSource_DC"
        Me.txtSource_DC.Size = New System.Drawing.Size(238, 20)
        Me.txtSource_DC.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(47, 127)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(522, 14)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Specify login credentials for the source environment. (Must be Exchange 2000, 2003" & _
    ", 2007, 2010, or 2013)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(34, 100)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(176, 20)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Source Environment:"
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.TabControl2)
        Me.UltraTabPageControl3.Controls.Add(Me.Label16)
        Me.UltraTabPageControl3.Controls.Add(Me.Label17)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(665, 432)
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Controls.Add(Me.TabPage5)
        Me.TabControl2.Location = New System.Drawing.Point(24, 149)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(614, 241)
        Me.TabControl2.TabIndex = 21
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Location = New System.Drawing.Point(4, 23)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(606, 214)
        Me.TabPage4.TabIndex = 0
        Me.TabPage4.Text = "Exchange 2000, 2003, 2007, 2010, 2013, or 2016"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnSelectTargetCreds)
        Me.GroupBox2.Controls.Add(Me.lblTargetChecks)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.TxtTaget_LDAP)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.txtTarget_password)
        Me.GroupBox2.Controls.Add(Me.txtTarget_Domain)
        Me.GroupBox2.Controls.Add(Me.txtTarget_UserName)
        Me.GroupBox2.Controls.Add(Me.txtTarget_DC)
        Me.GroupBox2.Location = New System.Drawing.Point(26, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(568, 193)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Target connection info:"
        '
        'btnSelectTargetCreds
        '
        Me.btnSelectTargetCreds.Location = New System.Drawing.Point(353, 113)
        Me.btnSelectTargetCreds.Name = "btnSelectTargetCreds"
        Me.btnSelectTargetCreds.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.ProfessionalSystem
        Me.btnSelectTargetCreds.Size = New System.Drawing.Size(181, 25)
        Me.btnSelectTargetCreds.TabIndex = 19
        Me.btnSelectTargetCreds.Values.Image = Global.My.Resources.Resources.ImportfromPUF
        Me.btnSelectTargetCreds.Values.Text = "Select existing credentials"
        '
        'lblTargetChecks
        '
        Me.lblTargetChecks.Location = New System.Drawing.Point(8, 160)
        Me.lblTargetChecks.Name = "lblTargetChecks"
        Me.lblTargetChecks.Size = New System.Drawing.Size(311, 20)
        Me.lblTargetChecks.TabIndex = 18
        Me.lblTargetChecks.Values.ExtraText = "Inspecting environment and credentials"
        Me.lblTargetChecks.Values.Image = Global.My.Resources.Resources.applyfilter
        Me.lblTargetChecks.Values.Text = "Please wait:"
        Me.lblTargetChecks.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(367, 38)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 14)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "LDAP Port:"
        '
        'TxtTaget_LDAP
        '
        Me.TxtTaget_LDAP.Location = New System.Drawing.Point(442, 31)
        Me.TxtTaget_LDAP.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.TxtTaget_LDAP.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TxtTaget_LDAP.Name = "TxtTaget_LDAP"
        Me.TxtTaget_LDAP.Size = New System.Drawing.Size(58, 20)
        Me.TxtTaget_LDAP.TabIndex = 8
        Me.TxtTaget_LDAP.Value = New Decimal(New Integer() {389, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(60, 122)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(60, 14)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "Password:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(70, 94)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(45, 14)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Domain:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(58, 62)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(59, 14)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "Username:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(25, 34)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(93, 14)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "Domain controller:"
        '
        'txtTarget_password
        '
        Me.txtTarget_password.Location = New System.Drawing.Point(122, 118)
        Me.txtTarget_password.Name = "txtTarget_password"
        Me.txtTarget_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtTarget_password.Size = New System.Drawing.Size(172, 20)
        Me.txtTarget_password.TabIndex = 3
        '
        'txtTarget_Domain
        '
        Me.txtTarget_Domain.Location = New System.Drawing.Point(122, 90)
        Me.txtTarget_Domain.Name = "txtTarget_Domain"
        Me.txtTarget_Domain.Size = New System.Drawing.Size(172, 20)
        Me.txtTarget_Domain.TabIndex = 2
        '
        'txtTarget_UserName
        '
        Me.txtTarget_UserName.Location = New System.Drawing.Point(122, 59)
        Me.txtTarget_UserName.Name = "txtTarget_UserName"
        Me.txtTarget_UserName.Size = New System.Drawing.Size(172, 20)
        Me.txtTarget_UserName.TabIndex = 1
        '
        'txtTarget_DC
        '
        Me.txtTarget_DC.Location = New System.Drawing.Point(122, 31)
        Me.txtTarget_DC.Name = "txtTarget_DC"
        Me.txtTarget_DC.Size = New System.Drawing.Size(238, 20)
        Me.txtTarget_DC.TabIndex = 0
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.LinkLabel4)
        Me.TabPage5.Controls.Add(Me.txtoffice365Password)
        Me.TabPage5.Controls.Add(Me.txtOffice365UserName)
        Me.TabPage5.Controls.Add(Me.UltraLabel58)
        Me.TabPage5.Controls.Add(Me.UltraLabel54)
        Me.TabPage5.Controls.Add(Me.UltraLabel53)
        Me.TabPage5.Controls.Add(Me.PictureBox2)
        Me.TabPage5.Location = New System.Drawing.Point(4, 23)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(606, 214)
        Me.TabPage5.TabIndex = 1
        Me.TabPage5.Text = "Office 365"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'LinkLabel4
        '
        Me.LinkLabel4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LinkLabel4.Location = New System.Drawing.Point(119, 126)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(283, 14)
        Me.LinkLabel4.TabIndex = 10
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "Need help signing in to Office 365? Visit portal.office.com"
        Me.LinkLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtoffice365Password
        '
        Me.txtoffice365Password.Location = New System.Drawing.Point(117, 95)
        Me.txtoffice365Password.Name = "txtoffice365Password"
        Me.txtoffice365Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtoffice365Password.Size = New System.Drawing.Size(299, 20)
        Me.txtoffice365Password.TabIndex = 9
        '
        'txtOffice365UserName
        '
        Me.txtOffice365UserName.Location = New System.Drawing.Point(117, 65)
        Me.txtOffice365UserName.Name = "txtOffice365UserName"
        Me.txtOffice365UserName.Size = New System.Drawing.Size(299, 20)
        Me.txtOffice365UserName.TabIndex = 8
        '
        'UltraLabel58
        '
        Me.UltraLabel58.AutoSize = True
        Me.UltraLabel58.Location = New System.Drawing.Point(50, 96)
        Me.UltraLabel58.Name = "UltraLabel58"
        Me.UltraLabel58.Size = New System.Drawing.Size(57, 14)
        Me.UltraLabel58.TabIndex = 7
        Me.UltraLabel58.Text = "Password:"
        Me.UltraLabel58.TextRenderingMode = CType(2, Infragistics.Win.TextRenderingMode)
        '
        'UltraLabel54
        '
        Me.UltraLabel54.AutoSize = True
        Me.UltraLabel54.Location = New System.Drawing.Point(44, 68)
        Me.UltraLabel54.Name = "UltraLabel54"
        Me.UltraLabel54.Size = New System.Drawing.Size(63, 14)
        Me.UltraLabel54.TabIndex = 6
        Me.UltraLabel54.Text = "User name:"
        Me.UltraLabel54.TextRenderingMode = CType(2, Infragistics.Win.TextRenderingMode)
        '
        'UltraLabel53
        '
        Me.UltraLabel53.Location = New System.Drawing.Point(44, 38)
        Me.UltraLabel53.Name = "UltraLabel53"
        Me.UltraLabel53.Size = New System.Drawing.Size(390, 24)
        Me.UltraLabel53.TabIndex = 2
        Me.UltraLabel53.Text = "Sign in with your Office 365 organizational (Global Administrator) account"
        Me.UltraLabel53.TextRenderingMode = CType(2, Infragistics.Win.TextRenderingMode)
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.My.Resources.Resources.office_365_logo_1_
        Me.PictureBox2.Location = New System.Drawing.Point(447, 4)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(151, 80)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(40, 127)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(603, 14)
        Me.Label16.TabIndex = 19
        Me.Label16.Text = "Specify login credentials for the target environment. (Must be Exchange 2000, 2003" & _
    ", 2007, 2010, 2013, 2016, or Office 365)"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(34, 100)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(171, 20)
        Me.Label17.TabIndex = 18
        Me.Label17.Text = "Target Environment:"
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.GroupBox3)
        Me.UltraTabPageControl4.Controls.Add(Me.Label18)
        Me.UltraTabPageControl4.Controls.Add(Me.Label19)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(665, 432)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkOnlyDisabledUsers)
        Me.GroupBox3.Controls.Add(Me.chkonlyHiddenfromAddressbook)
        Me.GroupBox3.Controls.Add(Me.chkExcludeDisabledWindows)
        Me.GroupBox3.Controls.Add(Me.chkExcludeHiddenFromAB)
        Me.GroupBox3.Controls.Add(Me.lblTestQuery)
        Me.GroupBox3.Controls.Add(Me.txtsourceRoot)
        Me.GroupBox3.Controls.Add(Me.UltraLabel21)
        Me.GroupBox3.Controls.Add(Me.txtSourceLDAPQueryString)
        Me.GroupBox3.Controls.Add(Me.UltraLabel20)
        Me.GroupBox3.Controls.Add(Me.CmdTest)
        Me.GroupBox3.Controls.Add(Me.butBrowseforSourceRoot)
        Me.GroupBox3.Controls.Add(Me.UltraLabel22)
        Me.GroupBox3.Controls.Add(Me.lbl3453)
        Me.GroupBox3.Controls.Add(Me.cbosourceSearchScope)
        Me.GroupBox3.Controls.Add(Me.cboSourceSearchType)
        Me.GroupBox3.Location = New System.Drawing.Point(49, 152)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(569, 235)
        Me.GroupBox3.TabIndex = 22
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Source query options"
        '
        'chkOnlyDisabledUsers
        '
        Me.chkOnlyDisabledUsers.AutoSize = True
        Me.chkOnlyDisabledUsers.Location = New System.Drawing.Point(277, 140)
        Me.chkOnlyDisabledUsers.Name = "chkOnlyDisabledUsers"
        Me.chkOnlyDisabledUsers.Size = New System.Drawing.Size(188, 18)
        Me.chkOnlyDisabledUsers.TabIndex = 23
        Me.chkOnlyDisabledUsers.Text = "Only disabled windows accounts"
        Me.chkOnlyDisabledUsers.UseVisualStyleBackColor = True
        '
        'chkonlyHiddenfromAddressbook
        '
        Me.chkonlyHiddenfromAddressbook.AutoSize = True
        Me.chkonlyHiddenfromAddressbook.Location = New System.Drawing.Point(35, 140)
        Me.chkonlyHiddenfromAddressbook.Name = "chkonlyHiddenfromAddressbook"
        Me.chkonlyHiddenfromAddressbook.Size = New System.Drawing.Size(215, 18)
        Me.chkonlyHiddenfromAddressbook.TabIndex = 22
        Me.chkonlyHiddenfromAddressbook.Text = "Only objects hidden from address book"
        Me.chkonlyHiddenfromAddressbook.UseVisualStyleBackColor = True
        '
        'chkExcludeDisabledWindows
        '
        Me.chkExcludeDisabledWindows.AutoSize = True
        Me.chkExcludeDisabledWindows.Location = New System.Drawing.Point(277, 123)
        Me.chkExcludeDisabledWindows.Name = "chkExcludeDisabledWindows"
        Me.chkExcludeDisabledWindows.Size = New System.Drawing.Size(204, 18)
        Me.chkExcludeDisabledWindows.TabIndex = 21
        Me.chkExcludeDisabledWindows.Text = "Exclude disabled windows accounts"
        Me.chkExcludeDisabledWindows.UseVisualStyleBackColor = True
        '
        'chkExcludeHiddenFromAB
        '
        Me.chkExcludeHiddenFromAB.AutoSize = True
        Me.chkExcludeHiddenFromAB.Location = New System.Drawing.Point(35, 123)
        Me.chkExcludeHiddenFromAB.Name = "chkExcludeHiddenFromAB"
        Me.chkExcludeHiddenFromAB.Size = New System.Drawing.Size(231, 18)
        Me.chkExcludeHiddenFromAB.TabIndex = 20
        Me.chkExcludeHiddenFromAB.Text = "Exclude objects hidden from address book"
        Me.chkExcludeHiddenFromAB.UseVisualStyleBackColor = True
        '
        'lblTestQuery
        '
        Me.lblTestQuery.Location = New System.Drawing.Point(266, 208)
        Me.lblTestQuery.Name = "lblTestQuery"
        Me.lblTestQuery.Size = New System.Drawing.Size(187, 20)
        Me.lblTestQuery.TabIndex = 19
        Me.lblTestQuery.Values.ExtraText = "Running query ..."
        Me.lblTestQuery.Values.Image = Global.My.Resources.Resources.applyfilter
        Me.lblTestQuery.Values.Text = "Please wait:"
        Me.lblTestQuery.Visible = False
        '
        'txtsourceRoot
        '
        Me.txtsourceRoot.Location = New System.Drawing.Point(34, 180)
        Me.txtsourceRoot.Name = "txtsourceRoot"
        Me.txtsourceRoot.ReadOnly = True
        Me.txtsourceRoot.Size = New System.Drawing.Size(496, 20)
        Me.txtsourceRoot.TabIndex = 15
        '
        'UltraLabel21
        '
        Me.UltraLabel21.Location = New System.Drawing.Point(29, 23)
        Me.UltraLabel21.Name = "UltraLabel21"
        Me.UltraLabel21.Size = New System.Drawing.Size(123, 15)
        Me.UltraLabel21.TabIndex = 10
        Me.UltraLabel21.Text = "Query Search Type:"
        '
        'txtSourceLDAPQueryString
        '
        Me.txtSourceLDAPQueryString.Location = New System.Drawing.Point(35, 94)
        Me.txtSourceLDAPQueryString.Name = "txtSourceLDAPQueryString"
        Me.txtSourceLDAPQueryString.ReadOnly = True
        Me.txtSourceLDAPQueryString.Size = New System.Drawing.Size(528, 20)
        Me.txtSourceLDAPQueryString.TabIndex = 14
        '
        'UltraLabel20
        '
        Me.UltraLabel20.Location = New System.Drawing.Point(32, 163)
        Me.UltraLabel20.Name = "UltraLabel20"
        Me.UltraLabel20.Size = New System.Drawing.Size(204, 25)
        Me.UltraLabel20.TabIndex = 4
        Me.UltraLabel20.Text = "Source objects from:"
        '
        'CmdTest
        '
        Me.CmdTest.Location = New System.Drawing.Point(459, 208)
        Me.CmdTest.Name = "CmdTest"
        Me.CmdTest.Size = New System.Drawing.Size(71, 22)
        Me.CmdTest.TabIndex = 13
        Me.CmdTest.Text = "&Test Query"
        '
        'butBrowseforSourceRoot
        '
        Me.butBrowseforSourceRoot.Location = New System.Drawing.Point(536, 179)
        Me.butBrowseforSourceRoot.Name = "butBrowseforSourceRoot"
        Me.butBrowseforSourceRoot.Size = New System.Drawing.Size(27, 22)
        Me.butBrowseforSourceRoot.TabIndex = 6
        Me.butBrowseforSourceRoot.Text = "..."
        '
        'UltraLabel22
        '
        Me.UltraLabel22.Location = New System.Drawing.Point(253, 23)
        Me.UltraLabel22.Name = "UltraLabel22"
        Me.UltraLabel22.Size = New System.Drawing.Size(123, 15)
        Me.UltraLabel22.TabIndex = 12
        Me.UltraLabel22.Text = "Search Scope:"
        '
        'lbl3453
        '
        Me.lbl3453.Location = New System.Drawing.Point(31, 73)
        Me.lbl3453.Name = "lbl3453"
        Me.lbl3453.Size = New System.Drawing.Size(532, 25)
        Me.lbl3453.TabIndex = 7
        Me.lbl3453.Text = "Source objects LDAP Query String (migrated objects will be excluded at runtime):"
        '
        'cbosourceSearchScope
        '
        Me.cbosourceSearchScope.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbosourceSearchScope.FormattingEnabled = True
        Me.cbosourceSearchScope.Location = New System.Drawing.Point(254, 44)
        Me.cbosourceSearchScope.Name = "cbosourceSearchScope"
        Me.cbosourceSearchScope.Size = New System.Drawing.Size(204, 22)
        Me.cbosourceSearchScope.TabIndex = 11
        '
        'cboSourceSearchType
        '
        Me.cboSourceSearchType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSourceSearchType.FormattingEnabled = True
        Me.cboSourceSearchType.Location = New System.Drawing.Point(30, 44)
        Me.cboSourceSearchType.Name = "cboSourceSearchType"
        Me.cboSourceSearchType.Size = New System.Drawing.Size(204, 22)
        Me.cboSourceSearchType.TabIndex = 9
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(47, 127)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(380, 14)
        Me.Label18.TabIndex = 21
        Me.Label18.Text = "Please specify source object query selection for inclusion in synchronization."
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(34, 100)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(260, 20)
        Me.Label19.TabIndex = 20
        Me.Label19.Text = "Source Object Query Selection:"
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.GroupBox4)
        Me.UltraTabPageControl5.Controls.Add(Me.Label20)
        Me.UltraTabPageControl5.Controls.Add(Me.Label21)
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(665, 432)
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblLinkDisabled)
        Me.GroupBox4.Controls.Add(Me.Label25)
        Me.GroupBox4.Controls.Add(Me.txttargetLDAPPAth)
        Me.GroupBox4.Controls.Add(Me.cboTargetObjectType)
        Me.GroupBox4.Controls.Add(Me.UltraLabel24)
        Me.GroupBox4.Controls.Add(Me.cboLinkAttribute)
        Me.GroupBox4.Controls.Add(Me.UltraLabel23)
        Me.GroupBox4.Controls.Add(Me.ButBrowseForNewTargetContiner)
        Me.GroupBox4.Controls.Add(Me.UltraLabel15)
        Me.GroupBox4.Location = New System.Drawing.Point(49, 152)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(586, 222)
        Me.GroupBox4.TabIndex = 24
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Target object options"
        '
        'lblLinkDisabled
        '
        Me.lblLinkDisabled.AutoSize = True
        Me.lblLinkDisabled.ForeColor = System.Drawing.Color.Maroon
        Me.lblLinkDisabled.Location = New System.Drawing.Point(333, 82)
        Me.lblLinkDisabled.Name = "lblLinkDisabled"
        Me.lblLinkDisabled.Size = New System.Drawing.Size(193, 14)
        Me.lblLinkDisabled.TabIndex = 17
        Me.lblLinkDisabled.Text = "Disabled - Link attribute already in use."
        Me.lblLinkDisabled.Visible = False
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(16, 42)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(548, 36)
        Me.Label25.TabIndex = 16
        Me.Label25.Text = "A link attribute is used to track relationships between the source and target obje" & _
    "cts. Please select which ‘Custom Attribute’ you would like to use for this purpo" & _
    "se."
        '
        'txttargetLDAPPAth
        '
        Me.txttargetLDAPPAth.Location = New System.Drawing.Point(16, 181)
        Me.txttargetLDAPPAth.Name = "txttargetLDAPPAth"
        Me.txttargetLDAPPAth.ReadOnly = True
        Me.txttargetLDAPPAth.Size = New System.Drawing.Size(521, 20)
        Me.txttargetLDAPPAth.TabIndex = 15
        '
        'cboTargetObjectType
        '
        Me.cboTargetObjectType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTargetObjectType.FormattingEnabled = True
        Me.cboTargetObjectType.Location = New System.Drawing.Point(16, 127)
        Me.cboTargetObjectType.Name = "cboTargetObjectType"
        Me.cboTargetObjectType.Size = New System.Drawing.Size(301, 22)
        Me.cboTargetObjectType.TabIndex = 14
        '
        'UltraLabel24
        '
        Me.UltraLabel24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel24.Location = New System.Drawing.Point(16, 106)
        Me.UltraLabel24.Name = "UltraLabel24"
        Me.UltraLabel24.Size = New System.Drawing.Size(127, 25)
        Me.UltraLabel24.TabIndex = 13
        Me.UltraLabel24.Text = "Create new objects as:"
        '
        'cboLinkAttribute
        '
        Me.cboLinkAttribute.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLinkAttribute.FormattingEnabled = True
        Me.cboLinkAttribute.Location = New System.Drawing.Point(16, 79)
        Me.cboLinkAttribute.Name = "cboLinkAttribute"
        Me.cboLinkAttribute.Size = New System.Drawing.Size(301, 22)
        Me.cboLinkAttribute.TabIndex = 12
        '
        'UltraLabel23
        '
        Me.UltraLabel23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel23.Location = New System.Drawing.Point(16, 24)
        Me.UltraLabel23.Name = "UltraLabel23"
        Me.UltraLabel23.Size = New System.Drawing.Size(99, 25)
        Me.UltraLabel23.TabIndex = 11
        Me.UltraLabel23.Text = "Link Attribute:"
        '
        'ButBrowseForNewTargetContiner
        '
        Me.ButBrowseForNewTargetContiner.Location = New System.Drawing.Point(543, 180)
        Me.ButBrowseForNewTargetContiner.Name = "ButBrowseForNewTargetContiner"
        Me.ButBrowseForNewTargetContiner.Size = New System.Drawing.Size(24, 22)
        Me.ButBrowseForNewTargetContiner.TabIndex = 10
        Me.ButBrowseForNewTargetContiner.Text = "..."
        '
        'UltraLabel15
        '
        Me.UltraLabel15.Location = New System.Drawing.Point(16, 156)
        Me.UltraLabel15.Name = "UltraLabel15"
        Me.UltraLabel15.Size = New System.Drawing.Size(284, 25)
        Me.UltraLabel15.TabIndex = 9
        Me.UltraLabel15.Text = "Create objects in the following location:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(47, 127)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(253, 14)
        Me.Label20.TabIndex = 23
        Me.Label20.Text = "Please specify how target objects are provisioned."
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(34, 100)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(132, 20)
        Me.Label21.TabIndex = 22
        Me.Label21.Text = "Target Objects:"
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.UltraTabControl2)
        Me.UltraTabPageControl6.Controls.Add(Me.Label22)
        Me.UltraTabPageControl6.Controls.Add(Me.Label23)
        Me.UltraTabPageControl6.Controls.Add(Me.Panel4)
        Me.UltraTabPageControl6.Controls.Add(Me.Panel3)
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(665, 432)
        '
        'UltraTabControl2
        '
        Appearance8.BackColor = System.Drawing.Color.WhiteSmoke
        Me.UltraTabControl2.ActiveTabAppearance = Appearance8
        Appearance9.BackColor = System.Drawing.Color.White
        Me.UltraTabControl2.Appearance = Appearance9
        Appearance11.BackColor = System.Drawing.Color.White
        Me.UltraTabControl2.ClientAreaAppearance = Appearance11
        Me.UltraTabControl2.Controls.Add(Me.UltraTabSharedControlsPage2)
        Me.UltraTabControl2.Controls.Add(Me.UltraTabPageControl9)
        Me.UltraTabControl2.Controls.Add(Me.UltraTabPageControl10)
        Me.UltraTabControl2.Controls.Add(Me.UltraTabPageControl11)
        Me.UltraTabControl2.Controls.Add(Me.UltraTabPageControl12)
        Me.UltraTabControl2.Controls.Add(Me.UltraTabPageControl13)
        Me.UltraTabControl2.Location = New System.Drawing.Point(38, 144)
        Me.UltraTabControl2.Name = "UltraTabControl2"
        Me.UltraTabControl2.SharedControlsPage = Me.UltraTabSharedControlsPage2
        Me.UltraTabControl2.Size = New System.Drawing.Size(602, 242)
        Me.UltraTabControl2.TabIndex = 35
        Appearance3.BackColor = System.Drawing.Color.White
        UltraTab2.Appearance = Appearance3
        Appearance4.BackColor = System.Drawing.Color.White
        UltraTab2.ClientAreaAppearance = Appearance4
        UltraTab2.Key = "general"
        UltraTab2.TabPage = Me.UltraTabPageControl9
        UltraTab2.Text = "General Options"
        Appearance5.BackColor = System.Drawing.Color.White
        UltraTab3.Appearance = Appearance5
        Appearance6.BackColor = System.Drawing.Color.White
        UltraTab3.ClientAreaAppearance = Appearance6
        UltraTab3.Key = "group"
        UltraTab3.TabPage = Me.UltraTabPageControl11
        UltraTab3.Text = "Group Options"
        UltraTab3.Visible = False
        Appearance12.BackColor = System.Drawing.Color.White
        UltraTab4.Appearance = Appearance12
        Appearance13.BackColor = System.Drawing.Color.White
        UltraTab4.ClientAreaAppearance = Appearance13
        UltraTab4.Key = "user"
        UltraTab4.TabPage = Me.UltraTabPageControl12
        UltraTab4.Text = "User / Contact Options"
        Appearance14.BackColor = System.Drawing.Color.White
        UltraTab5.Appearance = Appearance14
        Appearance15.BackColor = System.Drawing.Color.White
        UltraTab5.ClientAreaAppearance = Appearance15
        UltraTab5.Key = "advanced"
        UltraTab5.TabPage = Me.UltraTabPageControl10
        UltraTab5.Text = "Advanced Options"
        UltraTab6.Key = "Scripting"
        UltraTab6.TabPage = Me.UltraTabPageControl13
        UltraTab6.Text = "Scripting"
        Me.UltraTabControl2.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6})
        Me.UltraTabControl2.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.VisualStudio2005
        '
        'UltraTabSharedControlsPage2
        '
        Me.UltraTabSharedControlsPage2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage2.Name = "UltraTabSharedControlsPage2"
        Me.UltraTabSharedControlsPage2.Size = New System.Drawing.Size(598, 216)
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(47, 127)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(210, 14)
        Me.Label22.TabIndex = 25
        Me.Label22.Text = "Please specify options for this agreement."
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(34, 100)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(76, 20)
        Me.Label23.TabIndex = 24
        Me.Label23.Text = "Options:"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.LightGray
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 431)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(665, 1)
        Me.Panel4.TabIndex = 6
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(665, 2)
        Me.Panel3.TabIndex = 5
        '
        'UltraTabPageControl7
        '
        Me.UltraTabPageControl7.Controls.Add(Me.GroupBox6)
        Me.UltraTabPageControl7.Controls.Add(Me.Label26)
        Me.UltraTabPageControl7.Controls.Add(Me.Label27)
        Me.UltraTabPageControl7.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl7.Name = "UltraTabPageControl7"
        Me.UltraTabPageControl7.Size = New System.Drawing.Size(665, 432)
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label28)
        Me.GroupBox6.Controls.Add(Me.txtTargetSMTPNamesapce)
        Me.GroupBox6.Controls.Add(Me.UltraLabel2)
        Me.GroupBox6.Controls.Add(Me.chkEnableCoexistance)
        Me.GroupBox6.Location = New System.Drawing.Point(41, 155)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(599, 211)
        Me.GroupBox6.TabIndex = 28
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Coexistence"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(37, 144)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(129, 14)
        Me.Label28.TabIndex = 4
        Me.Label28.Text = "Target SMTP namespace:"
        '
        'txtTargetSMTPNamesapce
        '
        Me.txtTargetSMTPNamesapce.Location = New System.Drawing.Point(175, 141)
        Me.txtTargetSMTPNamesapce.Name = "txtTargetSMTPNamesapce"
        Me.txtTargetSMTPNamesapce.ReadOnly = True
        Me.txtTargetSMTPNamesapce.Size = New System.Drawing.Size(382, 20)
        Me.txtTargetSMTPNamesapce.TabIndex = 3
        '
        'UltraLabel2
        '
        Me.UltraLabel2.Location = New System.Drawing.Point(20, 30)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.UltraLabel2.Size = New System.Drawing.Size(566, 80)
        Me.UltraLabel2.TabIndex = 2
        Me.UltraLabel2.Text = resources.GetString("UltraLabel2.Text")
        Me.UltraLabel2.TextRenderingMode = CType(1, Infragistics.Win.TextRenderingMode)
        '
        'chkEnableCoexistance
        '
        Me.chkEnableCoexistance.Location = New System.Drawing.Point(20, 116)
        Me.chkEnableCoexistance.Name = "chkEnableCoexistance"
        Me.chkEnableCoexistance.Size = New System.Drawing.Size(411, 18)
        Me.chkEnableCoexistance.TabIndex = 0
        Me.chkEnableCoexistance.Text = "Enable coexistence features (uncheck to use source objects primary SMTP)"
        Me.chkEnableCoexistance.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(47, 127)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(178, 14)
        Me.Label26.TabIndex = 27
        Me.Label26.Text = "Please specify coexistence options"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(34, 100)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(176, 20)
        Me.Label27.TabIndex = 26
        Me.Label27.Text = "Coexistence options:"
        '
        'UltraTabPageControl8
        '
        Me.UltraTabPageControl8.Controls.Add(Me.ChkRunInWhatIfMode)
        Me.UltraTabPageControl8.Controls.Add(Me.ChkExecuteNow)
        Me.UltraTabPageControl8.Controls.Add(Me.Label29)
        Me.UltraTabPageControl8.Controls.Add(Me.Label30)
        Me.UltraTabPageControl8.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl8.Name = "UltraTabPageControl8"
        Me.UltraTabPageControl8.Size = New System.Drawing.Size(665, 432)
        '
        'ChkRunInWhatIfMode
        '
        Me.ChkRunInWhatIfMode.AutoSize = True
        Me.ChkRunInWhatIfMode.Enabled = False
        Me.ChkRunInWhatIfMode.Location = New System.Drawing.Point(119, 227)
        Me.ChkRunInWhatIfMode.Name = "ChkRunInWhatIfMode"
        Me.ChkRunInWhatIfMode.Size = New System.Drawing.Size(251, 18)
        Me.ChkRunInWhatIfMode.TabIndex = 31
        Me.ChkRunInWhatIfMode.Text = "Run Agreement in What If mode (Testing mode)"
        Me.ChkRunInWhatIfMode.UseVisualStyleBackColor = True
        '
        'ChkExecuteNow
        '
        Me.ChkExecuteNow.AutoSize = True
        Me.ChkExecuteNow.Location = New System.Drawing.Point(93, 202)
        Me.ChkExecuteNow.Name = "ChkExecuteNow"
        Me.ChkExecuteNow.Size = New System.Drawing.Size(205, 18)
        Me.ChkExecuteNow.TabIndex = 30
        Me.ChkExecuteNow.Text = "Run new connection agreement now"
        Me.ChkExecuteNow.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(47, 127)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(561, 39)
        Me.Label29.TabIndex = 29
        Me.Label29.Text = "Your new connection agreement is complete and ready to be used.  Clicking finish w" & _
    "ill save your new connection agreement and optionally execute in now."
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(34, 100)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(136, 20)
        Me.Label30.TabIndex = 28
        Me.Label30.Text = "Congratulations"
        '
        'UltraTab1
        '
        Appearance7.BackColor = System.Drawing.Color.White
        Me.UltraTab1.Appearance = Appearance7
        Me.UltraTab1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl3)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl4)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl5)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl6)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl7)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl8)
        Me.UltraTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraTab1.Location = New System.Drawing.Point(0, 0)
        Me.UltraTab1.Name = "UltraTab1"
        Me.UltraTab1.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.UltraGroupBox2, Me.UltraGroupBox1, Me.Panel2})
        Me.UltraTab1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTab1.Size = New System.Drawing.Size(665, 432)
        Me.UltraTab1.Style = CType(8, Infragistics.Win.UltraWinTabControl.UltraTabControlStyle)
        Me.UltraTab1.TabIndex = 0
        UltraTab7.TabPage = Me.UltraTabPageControl1
        UltraTab7.Tag = "0"
        UltraTab7.Text = "tab1"
        UltraTab8.TabPage = Me.UltraTabPageControl2
        UltraTab8.Tag = "1"
        UltraTab8.Text = "tab2"
        UltraTab9.TabPage = Me.UltraTabPageControl3
        UltraTab9.Tag = "2"
        UltraTab9.Text = "tab3"
        UltraTab10.TabPage = Me.UltraTabPageControl4
        UltraTab10.Tag = "3"
        UltraTab10.Text = "tab4"
        UltraTab11.TabPage = Me.UltraTabPageControl5
        UltraTab11.Tag = "4"
        UltraTab11.Text = "tab5"
        UltraTab12.TabPage = Me.UltraTabPageControl6
        UltraTab12.Tag = "5"
        UltraTab12.Text = "tab6"
        UltraTab13.TabPage = Me.UltraTabPageControl7
        UltraTab13.Tag = "6"
        UltraTab13.Text = "tab7"
        UltraTab14.TabPage = Me.UltraTabPageControl8
        UltraTab14.Tag = "7"
        UltraTab14.Text = "tab8"
        Me.UltraTab1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab7, UltraTab8, UltraTab9, UltraTab10, UltraTab11, UltraTab12, UltraTab13, UltraTab14})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.UltraGroupBox2)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.UltraGroupBox1)
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.Panel2)
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(665, 432)
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'Ex2007MgmtRuntimeCodeExecutionManager
        '
        Me.Ex2007MgmtRuntimeCodeExecutionManager.AssemblyFileNameAndPath = "Ellerix.Ex2007Mgmt.dll"
        Me.Ex2007MgmtRuntimeCodeExecutionManager.AssemblyInfo = resources.GetString("Ex2007MgmtRuntimeCodeExecutionManager.AssemblyInfo")
        Me.Ex2007MgmtRuntimeCodeExecutionManager.CreateAssemblyFile = True
        Me.Ex2007MgmtRuntimeCodeExecutionManager.Imports = "System" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "System.Collections" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "System.Diagnostics" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "System.Collections.Generic" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Microsoft.VisualBasic"
        Me.Ex2007MgmtRuntimeCodeExecutionManager.References = "Microsoft.Exchange.Data" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Microsoft.Exchange.Data.Directory" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Microsoft.exchange.diagnostics" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Migration.Common" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "System.Dir" & _
    "ectoryServices" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "System.Management.Automation"
        Me.Ex2007MgmtRuntimeCodeExecutionManager.SourceCode = resources.GetString("Ex2007MgmtRuntimeCodeExecutionManager.SourceCode")
        '
        'FrmWiz
        '
        Me.AcceptButton = Me.cmdNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(665, 432)
        Me.Controls.Add(Me.UltraTab1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(671, 460)
        Me.Name = "FrmWiz"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ellerix Collaboration Services - Wizard"
        Me.UltraTabPageControl9.ResumeLayout(False)
        Me.UltraTabPageControl9.PerformLayout()
        Me.UltraTabPageControl11.ResumeLayout(False)
        Me.UltraTabPageControl11.PerformLayout()
        Me.UltraTabPageControl12.ResumeLayout(False)
        Me.UltraTabPageControl12.PerformLayout()
        Me.UltraTabPageControl10.ResumeLayout(False)
        Me.UltraTabPageControl10.PerformLayout()
        Me.UltraTabPageControl13.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.TxtSource_LDAP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl3.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.TxtTaget_LDAP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.UltraTabPageControl4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.UltraTabPageControl5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.UltraTabPageControl6.ResumeLayout(False)
        Me.UltraTabPageControl6.PerformLayout()
        CType(Me.UltraTabControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl2.ResumeLayout(False)
        Me.UltraTabPageControl7.ResumeLayout(False)
        Me.UltraTabPageControl7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.UltraTabPageControl8.ResumeLayout(False)
        Me.UltraTabPageControl8.PerformLayout()
        CType(Me.UltraTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTab1.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
