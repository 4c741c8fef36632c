Imports System.ComponentModel
Imports System.Drawing.Text

Partial Class FrmAdClean
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAdClean))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnSelectTargetCreds = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.lblTargetChecks = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Label11 = New System.Windows.Forms.Label
        Me.TxtTaget_LDAP = New System.Windows.Forms.NumericUpDown
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtTarget_password = New System.Windows.Forms.TextBox
        Me.txtTarget_Domain = New System.Windows.Forms.TextBox
        Me.txtTarget_UserName = New System.Windows.Forms.TextBox
        Me.txtTarget_DC = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.cmdExportSelectionList = New System.Windows.Forms.Button
        Me.lblObjectsSelected = New System.Windows.Forms.Label
        Me.cmdRemoveSelected = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.DisplayName = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.NamespaceColumn = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.TargetAddress = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.DistinguishedName = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.CmdBrowse = New System.Windows.Forms.Button
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox
        Me.CmdBack = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.ContactName = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Status = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Notes = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblscanStatus = New System.Windows.Forms.Label
        Me.cmdExportScanList = New System.Windows.Forms.Button
        Me.PbScan = New System.Windows.Forms.ProgressBar
        Me.cmdCancelScan = New System.Windows.Forms.Button
        Me.CmdScanForIssues = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.chkpreservehidefromab = New System.Windows.Forms.CheckBox
        Me.chkMigProxys = New System.Windows.Forms.CheckBox
        Me.chkReAddAllGroups = New System.Windows.Forms.CheckBox
        Me.chkuseRUS = New System.Windows.Forms.CheckBox
        Me.txttargetLDAPPAth = New System.Windows.Forms.TextBox
        Me.ButBrowseForNewTargetContiner = New Infragistics.Win.Misc.UltraButton
        Me.UltraLabel15 = New Infragistics.Win.Misc.UltraLabel
        Me.Label5 = New System.Windows.Forms.Label
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
        Me.ProgressBar = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.lblCurrentStatus = New System.Windows.Forms.Label
        Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblCurrentObjectName = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.CmdViewLog = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.KryptonHeader2 = New ComponentFactory.Krypton.Toolkit.KryptonHeader
        Me.lblTotalCompleted = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblTotalFailed = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.lblTotalContacts = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.UltraGroupBox2 = New Infragistics.Win.Misc.UltraGroupBox
        Me.UltraTab1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.SFD_Tab = New System.Windows.Forms.SaveFileDialog
        Me.BGWScan = New System.ComponentModel.BackgroundWorker
        Me.BGWMigrate = New System.ComponentModel.BackgroundWorker
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.TxtTaget_LDAP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl3.SuspendLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.UltraTabPageControl5.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTab1.SuspendLayout()
        Me.UltraTabSharedControlsPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.UltraLabel2)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraLabel1)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(665, 350)
        '
        'UltraLabel2
        '
        Appearance3.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel2.Appearance = Appearance3
        Me.UltraLabel2.Location = New System.Drawing.Point(54, 90)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.UltraLabel2.Size = New System.Drawing.Size(558, 56)
        Me.UltraLabel2.TabIndex = 10
        Me.UltraLabel2.Text = "This wizard helps you identify and convert contact objects into Mail-Enabled user" & _
            " accounts. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To continue, click Next."
        '
        'UltraLabel1
        '
        Appearance4.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel1.Appearance = Appearance4
        Me.UltraLabel1.AutoSize = True
        Me.UltraLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel1.Location = New System.Drawing.Point(42, 42)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(528, 26)
        Me.UltraLabel1.TabIndex = 9
        Me.UltraLabel1.Text = "Welcome to the Active Directory Contact Cleanup Wizard"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.GroupBox2)
        Me.UltraTabPageControl2.Controls.Add(Me.Label16)
        Me.UltraTabPageControl2.Controls.Add(Me.Label17)
        Me.UltraTabPageControl2.Controls.Add(Me.UltraGroupBox1)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(0, 0)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(665, 350)
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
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
        Me.GroupBox2.Location = New System.Drawing.Point(56, 81)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(568, 193)
        Me.GroupBox2.TabIndex = 23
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
        Me.btnSelectTargetCreds.Values.Text = "Select existing credentials"
        '
        'lblTargetChecks
        '
        Me.lblTargetChecks.Location = New System.Drawing.Point(8, 160)
        Me.lblTargetChecks.Name = "lblTargetChecks"
        Me.lblTargetChecks.Size = New System.Drawing.Size(294, 20)
        Me.lblTargetChecks.TabIndex = 18
        Me.lblTargetChecks.Values.ExtraText = "Inspecting environment and credentials"
        Me.lblTargetChecks.Values.Text = "Please wait:"
        Me.lblTargetChecks.Visible = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(367, 38)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(60, 13)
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
        Me.Label12.Size = New System.Drawing.Size(56, 13)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "Password:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(70, 94)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(46, 13)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Domain:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(58, 62)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(58, 13)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "Username:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(25, 34)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(92, 13)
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
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(53, 51)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(463, 13)
        Me.Label16.TabIndex = 22
        Me.Label16.Text = "Please specify the login credentials for the target environment. (Must be Exchange" & _
            " 2010 or 2013)"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(40, 24)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(171, 20)
        Me.Label17.TabIndex = 21
        Me.Label17.Text = "Target Environment:"
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.cmdExportSelectionList)
        Me.UltraTabPageControl3.Controls.Add(Me.lblObjectsSelected)
        Me.UltraTabPageControl3.Controls.Add(Me.cmdRemoveSelected)
        Me.UltraTabPageControl3.Controls.Add(Me.ListView1)
        Me.UltraTabPageControl3.Controls.Add(Me.Label2)
        Me.UltraTabPageControl3.Controls.Add(Me.CmdBrowse)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(665, 350)
        '
        'cmdExportSelectionList
        '
        Me.cmdExportSelectionList.Location = New System.Drawing.Point(12, 286)
        Me.cmdExportSelectionList.Name = "cmdExportSelectionList"
        Me.cmdExportSelectionList.Size = New System.Drawing.Size(75, 23)
        Me.cmdExportSelectionList.TabIndex = 14
        Me.cmdExportSelectionList.Text = "&Export list"
        Me.cmdExportSelectionList.UseVisualStyleBackColor = True
        '
        'lblObjectsSelected
        '
        Me.lblObjectsSelected.Location = New System.Drawing.Point(417, 10)
        Me.lblObjectsSelected.Name = "lblObjectsSelected"
        Me.lblObjectsSelected.Size = New System.Drawing.Size(238, 23)
        Me.lblObjectsSelected.TabIndex = 13
        Me.lblObjectsSelected.Tag = "{0} Objects"
        Me.lblObjectsSelected.Text = "0 Objects"
        Me.lblObjectsSelected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdRemoveSelected
        '
        Me.cmdRemoveSelected.Enabled = False
        Me.cmdRemoveSelected.Location = New System.Drawing.Point(472, 286)
        Me.cmdRemoveSelected.Name = "cmdRemoveSelected"
        Me.cmdRemoveSelected.Size = New System.Drawing.Size(104, 23)
        Me.cmdRemoveSelected.TabIndex = 12
        Me.cmdRemoveSelected.Text = "&Remove Selected"
        Me.cmdRemoveSelected.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DisplayName, Me.NamespaceColumn, Me.TargetAddress, Me.DistinguishedName})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.Location = New System.Drawing.Point(12, 35)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(647, 247)
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.ListView1.TabIndex = 11
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'DisplayName
        '
        Me.DisplayName.Text = "Display Name"
        Me.DisplayName.Width = 255
        '
        'NamespaceColumn
        '
        Me.NamespaceColumn.Text = "Target Namespace"
        Me.NamespaceColumn.Width = 150
        '
        'TargetAddress
        '
        Me.TargetAddress.Text = "Target Address"
        Me.TargetAddress.Width = 200
        '
        'DistinguishedName
        '
        Me.DistinguishedName.Text = "Object DN"
        Me.DistinguishedName.Width = 255
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "imagesCAUGEOZ2.jpg")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(10, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(314, 17)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Select contacts to convert to Mail-Enabled Users"
        '
        'CmdBrowse
        '
        Me.CmdBrowse.Location = New System.Drawing.Point(582, 286)
        Me.CmdBrowse.Name = "CmdBrowse"
        Me.CmdBrowse.Size = New System.Drawing.Size(75, 23)
        Me.CmdBrowse.TabIndex = 9
        Me.CmdBrowse.Text = "&Add"
        Me.CmdBrowse.UseVisualStyleBackColor = True
        '
        'UltraGroupBox1
        '
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(8, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(126, Byte), Integer))
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance1.BackGradientStyle = CType(25, Infragistics.Win.GradientStyle)
        Me.UltraGroupBox1.Appearance = Appearance1
        Me.UltraGroupBox1.BorderStyle = CType(13, Infragistics.Win.Misc.GroupBoxBorderStyle)
        Me.UltraGroupBox1.ContentPadding.Right = 2
        Me.UltraGroupBox1.ContentPadding.Top = 2
        Me.UltraGroupBox1.Controls.Add(Me.CmdBack)
        Me.UltraGroupBox1.Controls.Add(Me.cmdNext)
        Me.UltraGroupBox1.Location = New System.Drawing.Point(2, 317)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(662, 30)
        Me.UltraGroupBox1.TabIndex = 8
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
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.ListView2)
        Me.UltraTabPageControl4.Controls.Add(Me.lblscanStatus)
        Me.UltraTabPageControl4.Controls.Add(Me.cmdExportScanList)
        Me.UltraTabPageControl4.Controls.Add(Me.PbScan)
        Me.UltraTabPageControl4.Controls.Add(Me.cmdCancelScan)
        Me.UltraTabPageControl4.Controls.Add(Me.CmdScanForIssues)
        Me.UltraTabPageControl4.Controls.Add(Me.Label4)
        Me.UltraTabPageControl4.Controls.Add(Me.Label3)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(665, 350)
        '
        'ListView2
        '
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ContactName, Me.Status, Me.Notes})
        Me.ListView2.FullRowSelect = True
        Me.ListView2.GridLines = True
        Me.ListView2.LargeImageList = Me.ImageList2
        Me.ListView2.Location = New System.Drawing.Point(14, 76)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(639, 203)
        Me.ListView2.SmallImageList = Me.ImageList2
        Me.ListView2.TabIndex = 13
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'ContactName
        '
        Me.ContactName.Text = "Display Name"
        Me.ContactName.Width = 250
        '
        'Status
        '
        Me.Status.Text = "Status"
        Me.Status.Width = 100
        '
        'Notes
        '
        Me.Notes.Text = "Notes"
        Me.Notes.Width = 1024
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "Pending")
        Me.ImageList2.Images.SetKeyName(1, "OK")
        Me.ImageList2.Images.SetKeyName(2, "Exception")
        '
        'lblscanStatus
        '
        Me.lblscanStatus.Location = New System.Drawing.Point(383, 59)
        Me.lblscanStatus.Name = "lblscanStatus"
        Me.lblscanStatus.Size = New System.Drawing.Size(269, 15)
        Me.lblscanStatus.TabIndex = 18
        Me.lblscanStatus.Tag = "{0} Ready, {1} Pending, {2} Have issues "
        Me.lblscanStatus.Text = "0 Ready, 0 Pending, 0 Have issues "
        Me.lblscanStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdExportScanList
        '
        Me.cmdExportScanList.Location = New System.Drawing.Point(14, 288)
        Me.cmdExportScanList.Name = "cmdExportScanList"
        Me.cmdExportScanList.Size = New System.Drawing.Size(75, 23)
        Me.cmdExportScanList.TabIndex = 17
        Me.cmdExportScanList.Text = "&Export list"
        Me.cmdExportScanList.UseVisualStyleBackColor = True
        '
        'PbScan
        '
        Me.PbScan.Location = New System.Drawing.Point(15, 280)
        Me.PbScan.Name = "PbScan"
        Me.PbScan.Size = New System.Drawing.Size(637, 5)
        Me.PbScan.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PbScan.TabIndex = 16
        Me.PbScan.Visible = False
        '
        'cmdCancelScan
        '
        Me.cmdCancelScan.Enabled = False
        Me.cmdCancelScan.Location = New System.Drawing.Point(468, 288)
        Me.cmdCancelScan.Name = "cmdCancelScan"
        Me.cmdCancelScan.Size = New System.Drawing.Size(90, 23)
        Me.cmdCancelScan.TabIndex = 15
        Me.cmdCancelScan.Text = "&Cancel Scan"
        Me.cmdCancelScan.UseVisualStyleBackColor = True
        Me.cmdCancelScan.Visible = False
        '
        'CmdScanForIssues
        '
        Me.CmdScanForIssues.Location = New System.Drawing.Point(559, 288)
        Me.CmdScanForIssues.Name = "CmdScanForIssues"
        Me.CmdScanForIssues.Size = New System.Drawing.Size(94, 23)
        Me.CmdScanForIssues.TabIndex = 14
        Me.CmdScanForIssues.Text = "&Scan for issues"
        Me.CmdScanForIssues.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(650, 46)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(11, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(109, 17)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Readiness scan"
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.chkpreservehidefromab)
        Me.UltraTabPageControl5.Controls.Add(Me.chkMigProxys)
        Me.UltraTabPageControl5.Controls.Add(Me.chkReAddAllGroups)
        Me.UltraTabPageControl5.Controls.Add(Me.chkuseRUS)
        Me.UltraTabPageControl5.Controls.Add(Me.txttargetLDAPPAth)
        Me.UltraTabPageControl5.Controls.Add(Me.ButBrowseForNewTargetContiner)
        Me.UltraTabPageControl5.Controls.Add(Me.UltraLabel15)
        Me.UltraTabPageControl5.Controls.Add(Me.Label5)
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(665, 350)
        '
        'chkpreservehidefromab
        '
        Me.chkpreservehidefromab.AutoSize = True
        Me.chkpreservehidefromab.Checked = True
        Me.chkpreservehidefromab.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkpreservehidefromab.Location = New System.Drawing.Point(30, 72)
        Me.chkpreservehidefromab.Name = "chkpreservehidefromab"
        Me.chkpreservehidefromab.Size = New System.Drawing.Size(223, 17)
        Me.chkpreservehidefromab.TabIndex = 36
        Me.chkpreservehidefromab.Text = "Preserve Hide from Address book settings"
        Me.chkpreservehidefromab.UseVisualStyleBackColor = True
        '
        'chkMigProxys
        '
        Me.chkMigProxys.AutoSize = True
        Me.chkMigProxys.Checked = True
        Me.chkMigProxys.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMigProxys.Location = New System.Drawing.Point(30, 95)
        Me.chkMigProxys.Name = "chkMigProxys"
        Me.chkMigProxys.Size = New System.Drawing.Size(227, 17)
        Me.chkMigProxys.TabIndex = 35
        Me.chkMigProxys.Text = "Migrate proxy addresses (email addresses) "
        Me.chkMigProxys.UseVisualStyleBackColor = True
        '
        'chkReAddAllGroups
        '
        Me.chkReAddAllGroups.AutoSize = True
        Me.chkReAddAllGroups.Checked = True
        Me.chkReAddAllGroups.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkReAddAllGroups.Location = New System.Drawing.Point(30, 118)
        Me.chkReAddAllGroups.Name = "chkReAddAllGroups"
        Me.chkReAddAllGroups.Size = New System.Drawing.Size(325, 17)
        Me.chkReAddAllGroups.TabIndex = 34
        Me.chkReAddAllGroups.Text = "Add new migrated object to all groups contact was a member of"
        Me.chkReAddAllGroups.UseVisualStyleBackColor = True
        '
        'chkuseRUS
        '
        Me.chkuseRUS.AutoSize = True
        Me.chkuseRUS.BackColor = System.Drawing.Color.Transparent
        Me.chkuseRUS.Checked = True
        Me.chkuseRUS.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkuseRUS.Location = New System.Drawing.Point(30, 141)
        Me.chkuseRUS.Name = "chkuseRUS"
        Me.chkuseRUS.Size = New System.Drawing.Size(352, 17)
        Me.chkuseRUS.TabIndex = 33
        Me.chkuseRUS.Text = "Automatically update e-mail addresses based on e-mail address policy"
        Me.chkuseRUS.UseVisualStyleBackColor = False
        '
        'txttargetLDAPPAth
        '
        Me.txttargetLDAPPAth.Location = New System.Drawing.Point(30, 261)
        Me.txttargetLDAPPAth.Name = "txttargetLDAPPAth"
        Me.txttargetLDAPPAth.ReadOnly = True
        Me.txttargetLDAPPAth.Size = New System.Drawing.Size(585, 20)
        Me.txttargetLDAPPAth.TabIndex = 18
        '
        'ButBrowseForNewTargetContiner
        '
        Me.ButBrowseForNewTargetContiner.Location = New System.Drawing.Point(621, 259)
        Me.ButBrowseForNewTargetContiner.Name = "ButBrowseForNewTargetContiner"
        Me.ButBrowseForNewTargetContiner.Size = New System.Drawing.Size(24, 22)
        Me.ButBrowseForNewTargetContiner.TabIndex = 17
        Me.ButBrowseForNewTargetContiner.Text = "..."
        '
        'UltraLabel15
        '
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Me.UltraLabel15.Appearance = Appearance2
        Me.UltraLabel15.Location = New System.Drawing.Point(30, 236)
        Me.UltraLabel15.Name = "UltraLabel15"
        Me.UltraLabel15.Size = New System.Drawing.Size(284, 25)
        Me.UltraLabel15.TabIndex = 16
        Me.UltraLabel15.Text = "Create objects in the following location:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(13, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 17)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Options"
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.KryptonHeaderGroup1)
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(665, 350)
        '
        'KryptonHeaderGroup1
        '
        Me.KryptonHeaderGroup1.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonHeaderGroup1.HeaderVisibleSecondary = False
        Me.KryptonHeaderGroup1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonHeaderGroup1.Name = "KryptonHeaderGroup1"
        Me.KryptonHeaderGroup1.PaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Blue
        '
        'KryptonHeaderGroup1.Panel
        '
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.ProgressBar)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.lblCurrentStatus)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.KryptonLabel5)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.lblCurrentObjectName)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.CmdViewLog)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.cmdCancel)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.KryptonHeader2)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.lblTotalCompleted)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.lblTotalFailed)
        Me.KryptonHeaderGroup1.Panel.Controls.Add(Me.lblTotalContacts)
        Me.KryptonHeaderGroup1.Panel.Padding = New System.Windows.Forms.Padding(3)
        Me.KryptonHeaderGroup1.Size = New System.Drawing.Size(665, 313)
        Me.KryptonHeaderGroup1.TabIndex = 18
        Me.KryptonHeaderGroup1.ValuesPrimary.Heading = "Summary"
        Me.KryptonHeaderGroup1.ValuesPrimary.Image = Nothing
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(155, 72)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(501, 15)
        Me.ProgressBar.TabIndex = 18
        Me.ProgressBar.Text = "[Formatted]"
        '
        'lblCurrentStatus
        '
        Me.lblCurrentStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblCurrentStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCurrentStatus.Location = New System.Drawing.Point(3, 134)
        Me.lblCurrentStatus.Name = "lblCurrentStatus"
        Me.lblCurrentStatus.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.lblCurrentStatus.Size = New System.Drawing.Size(657, 86)
        Me.lblCurrentStatus.TabIndex = 22
        '
        'KryptonLabel5
        '
        Me.KryptonLabel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonLabel5.Location = New System.Drawing.Point(3, 114)
        Me.KryptonLabel5.Name = "KryptonLabel5"
        Me.KryptonLabel5.Size = New System.Drawing.Size(657, 20)
        Me.KryptonLabel5.StateCommon.ShortText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel5.StateNormal.ShortText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KryptonLabel5.TabIndex = 24
        Me.KryptonLabel5.Values.Text = "Current status:"
        '
        'lblCurrentObjectName
        '
        Me.lblCurrentObjectName.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCurrentObjectName.Location = New System.Drawing.Point(3, 94)
        Me.lblCurrentObjectName.Name = "lblCurrentObjectName"
        Me.lblCurrentObjectName.Size = New System.Drawing.Size(657, 20)
        Me.lblCurrentObjectName.TabIndex = 23
        Me.lblCurrentObjectName.Values.ExtraText = " "
        Me.lblCurrentObjectName.Values.Text = "Current Object:"
        '
        'CmdViewLog
        '
        Me.CmdViewLog.Enabled = False
        Me.CmdViewLog.Location = New System.Drawing.Point(494, 251)
        Me.CmdViewLog.Name = "CmdViewLog"
        Me.CmdViewLog.Size = New System.Drawing.Size(75, 23)
        Me.CmdViewLog.TabIndex = 26
        Me.CmdViewLog.Text = "&View Log"
        Me.CmdViewLog.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(575, 251)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 25
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'KryptonHeader2
        '
        Me.KryptonHeader2.Dock = System.Windows.Forms.DockStyle.Top
        Me.KryptonHeader2.Location = New System.Drawing.Point(3, 63)
        Me.KryptonHeader2.Name = "KryptonHeader2"
        Me.KryptonHeader2.Size = New System.Drawing.Size(657, 31)
        Me.KryptonHeader2.TabIndex = 21
        Me.KryptonHeader2.Values.Description = " "
        Me.KryptonHeader2.Values.Heading = "Current Status"
        Me.KryptonHeader2.Values.Image = Nothing
        '
        'lblTotalCompleted
        '
        Me.lblTotalCompleted.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTotalCompleted.Location = New System.Drawing.Point(3, 43)
        Me.lblTotalCompleted.Name = "lblTotalCompleted"
        Me.lblTotalCompleted.Size = New System.Drawing.Size(657, 20)
        Me.lblTotalCompleted.TabIndex = 15
        Me.lblTotalCompleted.Values.ExtraText = "0"
        Me.lblTotalCompleted.Values.Text = "Total Contacts completed:"
        '
        'lblTotalFailed
        '
        Me.lblTotalFailed.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTotalFailed.Location = New System.Drawing.Point(3, 23)
        Me.lblTotalFailed.Name = "lblTotalFailed"
        Me.lblTotalFailed.Size = New System.Drawing.Size(657, 20)
        Me.lblTotalFailed.TabIndex = 16
        Me.lblTotalFailed.Values.ExtraText = "0"
        Me.lblTotalFailed.Values.Text = "Total Contacts failed:"
        '
        'lblTotalContacts
        '
        Me.lblTotalContacts.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTotalContacts.Location = New System.Drawing.Point(3, 3)
        Me.lblTotalContacts.Name = "lblTotalContacts"
        Me.lblTotalContacts.Size = New System.Drawing.Size(657, 20)
        Me.lblTotalContacts.TabIndex = 14
        Me.lblTotalContacts.Values.ExtraText = "0"
        Me.lblTotalContacts.Values.Text = "Total Contacts:"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(665, 80)
        Me.Panel2.TabIndex = 6
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.AdClean.My.Resources.Resources.untitled
        Me.PictureBox1.Location = New System.Drawing.Point(540, 17)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.AdClean.My.Resources.Resources.imagesCAG04QFR
        Me.PictureBox2.Location = New System.Drawing.Point(566, 3)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(107, 67)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Times New Roman", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(340, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Ellerix AD Contact Cleanup Wizard"
        '
        'UltraGroupBox2
        '
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(8, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(126, Byte), Integer))
        Appearance5.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(3, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(195, Byte), Integer))
        Appearance5.BackGradientStyle = CType(13, Infragistics.Win.GradientStyle)
        Me.UltraGroupBox2.Appearance = Appearance5
        Me.UltraGroupBox2.BorderStyle = CType(4, Infragistics.Win.Misc.GroupBoxBorderStyle)
        Me.UltraGroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraGroupBox2.Location = New System.Drawing.Point(0, 80)
        Me.UltraGroupBox2.Name = "UltraGroupBox2"
        Me.UltraGroupBox2.Size = New System.Drawing.Size(665, 2)
        Me.UltraGroupBox2.TabIndex = 9
        '
        'UltraTab1
        '
        Me.UltraTab1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl3)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl4)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl5)
        Me.UltraTab1.Controls.Add(Me.UltraTabPageControl6)
        Me.UltraTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraTab1.Location = New System.Drawing.Point(0, 82)
        Me.UltraTab1.Name = "UltraTab1"
        Me.UltraTab1.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.UltraGroupBox1})
        Me.UltraTab1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTab1.Size = New System.Drawing.Size(665, 350)
        Me.UltraTab1.Style = CType(8, Infragistics.Win.UltraWinTabControl.UltraTabControlStyle)
        Me.UltraTab1.TabIndex = 10
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Tag = "0"
        UltraTab1.Text = "tab1"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Tag = "1"
        UltraTab2.Text = "tab2"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Tag = "2"
        UltraTab3.Text = "tab3"
        UltraTab4.TabPage = Me.UltraTabPageControl4
        UltraTab4.Tag = "3"
        UltraTab4.Text = "tab4"
        UltraTab5.TabPage = Me.UltraTabPageControl5
        UltraTab5.Tag = "4"
        UltraTab5.Text = "tab5"
        UltraTab6.TabPage = Me.UltraTabPageControl6
        UltraTab6.Tag = "5"
        UltraTab6.Text = "tab6"
        Me.UltraTab1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6})
        Me.UltraTab1.TabStop = False
        Me.UltraTab1.ViewStyle = CType(2, Infragistics.Win.UltraWinTabControl.ViewStyle)
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Controls.Add(Me.UltraGroupBox1)
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(665, 350)
        '
        'SFD_Tab
        '
        Me.SFD_Tab.DefaultExt = "TAB"
        Me.SFD_Tab.Filter = "TAB files|*.tab"
        '
        'BGWScan
        '
        Me.BGWScan.WorkerReportsProgress = True
        Me.BGWScan.WorkerSupportsCancellation = True
        '
        'BGWMigrate
        '
        Me.BGWMigrate.WorkerReportsProgress = True
        Me.BGWMigrate.WorkerSupportsCancellation = True
        '
        'FrmAdClean
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(665, 432)
        Me.Controls.Add(Me.UltraTab1)
        Me.Controls.Add(Me.UltraGroupBox2)
        Me.Controls.Add(Me.Panel2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmAdClean"
        Me.Text = "Ellerix AD Contact Cleanup Wizard"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.TxtTaget_LDAP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl3.PerformLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.UltraTabPageControl4.PerformLayout()
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.UltraTabPageControl5.PerformLayout()
        Me.UltraTabPageControl6.ResumeLayout(False)
        CType(Me.KryptonHeaderGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        Me.KryptonHeaderGroup1.Panel.PerformLayout()
        CType(Me.KryptonHeaderGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTab1.ResumeLayout(False)
        Me.UltraTabSharedControlsPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
