' Lists the connection agreements kept as subfolders of Common.ConnectionAgreementDir, shows them
' in a tree grouped by source filter type, and launches external tools against the agreement
' selected there. DoFetchAgreements scans the disk into _existingagreements. DoTreeView then reads
' each agreement's options through GetAgreementDetails, fills a DS_Agreements table for the
' inventory report, and builds nodes whose Tag is the ConnectionAgreement. Menu and view handlers
' act on TreeView.SelectedNode's Tag. Edit, run and new-agreement actions start child processes
' tracked in Workers, and when one exits WorkerComplete rescans and rebuilds the tree. Each
' refresh replaces both the dictionary and the nodes, so DoFetchAgreements must always run before
' DoTreeView.
Imports Infragistics.Win
Imports System.Windows.Forms
Imports System.Data
Imports System.Threading
Imports Ellerix.Migration.Staging

Public Class FrmMainUI

    ''' <summary>
    ''' Keyed by agreement folder name. It is Nothing until the first DoFetchAgreements, which
    ''' replaces it with a new dictionary each time, so the status timer and DoTreeView both test
    ''' for Nothing before reading it.
    ''' </summary>
    Private _existingagreements As Generic.Dictionary(Of String, ConnectionAgreement)
    ''' <summary>
    ''' Processes started by this form whose Exited event is wired to WorkerComplete. Each one stays
    ''' in this list until WorkerComplete removes and disposes it. The contact cleanup and AD GUID
    ''' tools are not added here, so their exit triggers no refresh.
    ''' </summary>
    Private Workers As New List(Of Process)

#Region "Treenodes"
    ''' <summary>
    ''' Rebuilt from scratch by every DoTreeView. The inventory report binds directly to it, which
    ''' is why that report calls DoTreeView first.
    ''' </summary>
    Dim _DsAgreements As DS_Agreements
    ''' <summary>
    ''' Filled at load from the executable's file version. If that lookup fails it stays empty, and
    ''' the update prompt in BGwCheckForUpdates_ProgressChanged is then never shown, because that
    ''' check requires a non-empty value containing a dot.
    ''' </summary>
    Dim FileVersion As String = String.Empty
    ''' <summary>
    ''' Used as both the key and the Tag of the root node. NodeMouseClick compares a string Tag
    ''' against it to decide whether a right-click opens mnyRootNode. The category nodes also carry
    ''' string tags, so they clear the view but open no menu.
    ''' </summary>
    Private Const RootNodeKey As String = "{C56A8262-8C26-4385-A485-0A4E70166156}"
    Private RootNode As TreeNode = Nothing
    Private AgreementNode_Custom As TreeNode = Nothing
    Private AgreementNode_MailboxEnabledUsers As TreeNode = Nothing
    Private AgreementNode_MailboxEnabledContact As TreeNode = Nothing
    Private AgreementNode_Other As TreeNode = Nothing
    Private AgreementNode_group As TreeNode = Nothing
    Private AgreementNode_MailEnabledUser As TreeNode = Nothing
    Private AgreementNode_Bytype As TreeNode = Nothing
    Private _lastSelectedNode As TreeNode = Nothing
    ''' <summary>
    ''' The folder name of the last agreement node selected. It survives tree rebuilds, so
    ''' DoTreeView can reselect the same agreement after a refresh. Selecting a category node does
    ''' not clear it.
    ''' </summary>
    Private _LastSelectedCAKey As String = String.Empty
    ''' <summary>
    ''' Source of a schema copy. It stays Nothing until Copy is used, and while it is Nothing the
    ''' Paste item stays disabled.
    ''' </summary>
    Private _Copy As CopyPasteSchema = Nothing
#End Region

    ''' <summary>
    ''' IntPtr.Size is 8 only in a 64-bit process, so this reflects the bitness of the running
    ''' process, not of the operating system. It picks the header label and, during the update
    ''' check, the 64-bit download link.
    ''' </summary>
    Private is64bit As Boolean = (IntPtr.Size = 8)
    ''' <summary>
    ''' Default installer link. The update check replaces it only with values that IsWebUrl accepts
    ''' as absolute http or https addresses.
    ''' </summary>
    Private DownloadUrl As String = "http://download.vendor.example/Products/Collaboration_Suite/CurrentVersion/PCS_Installer.exe"

    ''' <summary>
    ''' The status label's Tag is used as a composite format string, and the agreement count fills
    ''' its {0} placeholder. With three agreements loaded, {0} becomes 3.
    ''' </summary>
    Private Sub timerStatusBar_Tick(sender As Object, e As EventArgs) Handles timerStatusBar.Tick
        toolstriptime.Text = DateTime.Now.ToString

        If Not _existingagreements Is Nothing Then
            tsstatus.Text = String.Format(tsstatus.Tag, _existingagreements.Count.ToString)
        End If
    End Sub


#Region "Data Fetch helper functions"
    ''' <summary>
    ''' Rebuilds _existingagreements from the folders on disk. Each call creates new
    ''' ConnectionAgreement objects whose LinkedTreeNode is still Nothing, so DoTreeView must follow
    ''' before any node or reselection is used. The wait cursor is restored in Finally whether or
    ''' not the scan fails.
    ''' </summary>
    Private Sub DoFetchAgreements()
        Dim OldCursor As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' The dictionary is created before the Try, so a failing scan leaves an empty dictionary
        ' rather than Nothing or a stale one.
        _existingagreements = New Generic.Dictionary(Of String, ConnectionAgreement)
        Try
            ' Only immediate subfolders are scanned. If the root folder is missing, GetDirectories
            ' throws, and the catch below reports the error and leaves the list empty.
            Dim DIrs() As String = IO.Directory.GetDirectories(Common.ConnectionAgreementDir)
            If DIrs Is Nothing OrElse DIrs.Length = 0 Then
                _existingagreements.Clear()
            Else
                For Each agreementdir In DIrs
                    Dim dirfiles() As String = IO.Directory.GetFiles(agreementdir)
                    ' A folder counts as an agreement only when both options.dat and props.dat are
                    ' present. Contains compares the full path strings exactly and
                    ' case-sensitively against the names GetFiles returns, so only the spellings
                    ' options.dat, props.dat and Props.dat match. Folders that fail the test are
                    ' skipped without any message.
                    If (dirfiles.Contains(IO.Path.Combine(agreementdir, "options.dat")) AndAlso dirfiles.Contains(IO.Path.Combine(agreementdir, "props.dat"))) OrElse
                    (dirfiles.Contains(IO.Path.Combine(agreementdir, "options.dat")) AndAlso dirfiles.Contains(IO.Path.Combine(agreementdir, "Props.dat"))) Then
                        ' The folder name serves both as the dictionary key and as CAGuid. The props
                        ' file is named props.dat, as the schema editor and the engine name it, so a
                        ' paste writes the file they read also where paths are case-sensitive. The logs
                        ' folder is likewise the engine's logs.
                        Dim CA As ConnectionAgreement = New ConnectionAgreement(String.Empty, agreementdir, IO.Path.GetFileName(agreementdir), agreementdir & "\options.dat", agreementdir & "\props.dat", agreementdir & "\logs")
                        ' name.dat is optional. If it cannot be read, CARename stays empty, and
                        ' DoTreeView then labels the node with the folder name.
                        Try
                            If IO.File.Exists(agreementdir & "\name.dat") Then
                                CA.CARename = IO.File.ReadAllText(agreementdir & "\name.dat")
                            End If
                        Catch ex As Exception
                            CA.CARename = ""
                        End Try
                        ' Folder names under one parent are unique, so the key used by the status
                        ' count, by reselection and by cloning is the bare folder name, such as
                        ' CA-<guid>.
                        _existingagreements.Add(IO.Path.GetFileName(agreementdir), CA)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any failure discards every agreement found so far, so the tree shows none rather
            ' than a partial list.
            MsgBox("Error getting list of existing agreements. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error")
            _existingagreements.Clear()
        Finally
            System.Windows.Forms.Cursor.Current = OldCursor
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Runs in this order: header text, the background update check, the disk scan, the tree build,
    ''' and finally an empty agreement view.
    ''' </summary>
    Private Sub FrmMainUI_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Get the version of the app
        Try
            Dim versionInfo As System.Diagnostics.FileVersionInfo
            ' FileVersion can be Nothing when the executable has no version resource. The ToString
            ' call then throws, and the catch leaves both the header description and FileVersion
            ' empty.
            versionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
            If is64bit Then
                KryptonHeaderGroup1.ValuesPrimary.Description = "(64 bit) Version: " & versionInfo.FileVersion.ToString
            Else
                KryptonHeaderGroup1.ValuesPrimary.Description = "(32 bit) Version: " & versionInfo.FileVersion.ToString
            End If
            FileVersion = versionInfo.FileVersion.ToString
        Catch ex As Exception
            KryptonHeaderGroup1.ValuesPrimary.Description = String.Empty
        End Try

        ' This is appended even after the catch above, so the licence state always shows in the
        ' header.
        KryptonHeaderGroup1.ValuesPrimary.Description &= " - Is Licensed: " & My.Application.IsLicensed.ToString

        ' Starts the update check on a worker thread. Its result comes back to the UI through
        ' ProgressChanged, and load does not wait for it.
        BGwCheckForUpdates.RunWorkerAsync()

        DoFetchAgreements()
        DoTreeView()
        AView.Reset()
    End Sub

    Private Sub DoTreeView()
        ' A call from another thread is queued onto the UI thread. BeginInvoke returns at once, so
        ' the caller continues before the tree is rebuilt.
        If TreeView.InvokeRequired Then
            TreeView.BeginInvoke(New MethodInvoker(Sub()
                                                       DoTreeView()
                                                   End Sub))
            Return
        End If
        ' The whole tree is discarded. Every node reference held in the fields and in the
        ' ConnectionAgreement objects is recreated below from _existingagreements.
        TreeView.Nodes.Clear()
        ' Image index 0 is used only for the root. Agreement nodes use indexes 1 to 4, which
        ' addNode chooses.
        RootNode = TreeView.Nodes.Add(RootNodeKey, "Connection Agreements", 0)
        RootNode.Tag = RootNodeKey

        ' The category nodes carry string tags. Click handlers use a string tag to tell a category
        ' node from an agreement node, whose tag is a ConnectionAgreement.
        AgreementNode_Bytype = RootNode.Nodes.Add("ByType", "Agreements by Source Type")
        AgreementNode_Bytype.Tag = "ByType"

        'Add a new Node to the root that contains agreements that are set to operate on Objects of type IUser and are mailbox enabled
        AgreementNode_MailboxEnabledUsers = AgreementNode_Bytype.Nodes.Add("MailboxEnabledUsers", "Mailbox Enabled Users")
        AgreementNode_MailboxEnabledUsers.Tag = "MailboxEnabledUsers"

        'Add a new Node to the root that contains agreements that are set to operate on Objects of type IContact and are mailbox enabled
        AgreementNode_MailboxEnabledContact = AgreementNode_Bytype.Nodes.Add("MailEnabledContact", "Mail Enabled Contacts")
        AgreementNode_MailboxEnabledContact.Tag = "MailEnabledContact"

        AgreementNode_MailEnabledUser = AgreementNode_Bytype.Nodes.Add("MailEnabledUser", "Mail Enabled Users")
        AgreementNode_MailEnabledUser.Tag = "MailEnabledUser"

        AgreementNode_group = AgreementNode_Bytype.Nodes.Add("Group", "Mail Enabled Groups")
        AgreementNode_group.Tag = "Group"

        AgreementNode_Custom = AgreementNode_Bytype.Nodes.Add("Custom", "Custom")
        AgreementNode_Custom.Tag = "Custom"

        AgreementNode_Other = AgreementNode_Bytype.Nodes.Add("Other", "Has Errors")
        AgreementNode_Other.Tag = "Other"

        ' A fresh dataset on each rebuild, so the inventory report never shows rows for agreements
        ' deleted since the last refresh.
        _DsAgreements = New DS_Agreements
        Dim tbl As DS_Agreements.Tbl_AgreementsDataTable = Nothing
        If _DsAgreements.Tables.Contains("Tbl_Agreements") Then
            tbl = _DsAgreements.Tables("Tbl_Agreements")
        End If

        If Not _existingagreements Is Nothing AndAlso _existingagreements.Count <> 0 Then
            For Each CA As KeyValuePair(Of String, ConnectionAgreement) In _existingagreements
                'Get more information about the agreement like when was it last run and how many objects were synched with this agreement...
                Dim AgreementInfo As agreementdetails = GetAgreementDetails(CA.Value.OptionsFilePath)
                ' Rows are added only for agreements whose options could be read, so agreements
                ' under Has Errors are missing from the inventory report.
                If Not tbl Is Nothing AndAlso Not AgreementInfo Is Nothing Then
                    Dim R As DS_Agreements.Tbl_AgreementsRow = tbl.Rows.Add()
                    R.AgreementRootPath = CA.Value.FullPath
                    ' Enum.GetName gives the member name as text. A numeric value that is not a
                    ' defined member yields Nothing instead of a name.
                    R.AgreementType = System.Enum.GetName(GetType(iBase.FilterSearchType), AgreementInfo.AgreementType)
                    R.TargetObjectType = System.Enum.GetName(GetType(iBase.ObjectType), AgreementInfo.TargetObjectType)
                    R.Host = My.Computer.Name
                    R.LogsPath = CA.Value.LogsDir
                    ' Display-name rule, shared with addNode: use the text from name.dat when
                    ' present, otherwise the folder name.
                    If Not CA.Value.CARename = String.Empty Then
                        R.Name = CA.Value.CARename
                    Else
                        R.Name = CA.Value.CAGuid
                    End If
                    R.OptionsPath = CA.Value.OptionsFilePath
                    R.SchemaPropsPath = CA.Value.PropsPath
                    R.HasRun = AgreementInfo.HasRun
                    R.Description = AgreementInfo.Description
                    R.SourceDCName = AgreementInfo.SourceDCName
                    R.TargetDCName = AgreementInfo.TargetDcName
                    ' Both timestamps come from the options file, so saving the agreement in the
                    ' editor moves the modified time while the creation time stays the same.
                    R.WhenCreated = IO.File.GetCreationTime(CA.Value.OptionsFilePath)
                    R.WhenLastModifyed = IO.File.GetLastWriteTime(CA.Value.OptionsFilePath)
                    If AgreementInfo.HasRun Then
                        R.LastRun = AgreementInfo.LastRun
                    Else
                        R.LastRun = Nothing
                    End If
                    R.TotalCompleted = AgreementInfo.totalCompleted
                    R.TotalFailed = AgreementInfo.TotalFailed
                    R.TotalProcessed = AgreementInfo.TotalProcessed
                    R.TotalSkipped = AgreementInfo.TotalSkipped
                    ' Marks the new row as unchanged, so the bound report starts with no pending
                    ' edits.
                    R.AcceptChanges()
                End If

                ' These values must be copied onto the agreement before addNode runs, because
                ' addNode picks the icon and tooltip from HasRun, AgreementType, NumberFailed and
                ' HasIncompleteMembers.
                If Not AgreementInfo Is Nothing Then
                    CA.Value.HasGroupResultData = AgreementInfo.HasGroupResultData
                    CA.Value.UseUSNBasedTracking = AgreementInfo.UseUSNBasedTracking
                    CA.Value.HasIncompleteMembers = AgreementInfo.HasIncompleteMembers
                    CA.Value.GroupResultDataFilePath = AgreementInfo.GroupResultDataFilePath
                    CA.Value.AgreementType = AgreementInfo.AgreementType
                    ' Counts are copied only for agreements that have run. Otherwise they stay 0
                    ' and HasRun stays False, which makes addNode show the not-run icon.
                    If AgreementInfo.HasRun Then
                        CA.Value.NumberFailed = AgreementInfo.TotalFailed
                        CA.Value.NumberCompleted = AgreementInfo.totalCompleted
                        CA.Value.NumberSkipped = AgreementInfo.TotalSkipped
                        CA.Value.HasRun = AgreementInfo.HasRun
                    End If
                    ' Only these five filter types get a node. An agreement whose options read
                    ' cleanly but whose type matches none of them gets no node, and its
                    ' LinkedTreeNode stays Nothing.
                    Select Case AgreementInfo.AgreementType
                        Case iBase.FilterSearchType.Custom
                            ' The folder name is passed as both name and key, and the agreement as
                            ' both target and tag. The rename, when one is set, becomes the
                            ' visible text.
                            addNode(CA.Value, CA.Value.CAGuid, CA.Value.CAGuid, AgreementNode_Custom, CA.Value, CA.Value.CARename)
                        Case iBase.FilterSearchType.MailboxEnabledUser
                            addNode(CA.Value, CA.Value.CAGuid, CA.Value.CAGuid, AgreementNode_MailboxEnabledUsers, CA.Value, CA.Value.CARename)
                        Case iBase.FilterSearchType.MailEnabledContact
                            addNode(CA.Value, CA.Value.CAGuid, CA.Value.CAGuid, AgreementNode_MailboxEnabledContact, CA.Value, CA.Value.CARename)
                        Case iBase.FilterSearchType.MailEnabledGroup
                            addNode(CA.Value, CA.Value.CAGuid, CA.Value.CAGuid, AgreementNode_group, CA.Value, CA.Value.CARename)
                        Case iBase.FilterSearchType.MailEnabledUser
                            addNode(CA.Value, CA.Value.CAGuid, CA.Value.CAGuid, AgreementNode_MailEnabledUser, CA.Value, CA.Value.CARename)
                    End Select
                Else
                    ' Agreements whose options could not be read still get a node, so they can be
                    ' deleted, edited or opened. Their HasRun is False, so they show the not-run
                    ' icon.
                    addNode(CA.Value, CA.Value.CAGuid, CA.Value.CAGuid, AgreementNode_Other, CA.Value, CA.Value.CARename)
                End If
            Next
        End If

        RootNode.ExpandAll()

        ' Reselects the agreement that was selected before the rebuild. If that folder no longer
        ' exists, Item throws KeyNotFoundException, and the catch clears both the selection and
        ' the view.
        If _LastSelectedCAKey <> String.Empty Then
            Try
                Dim lastSelectedCA As ConnectionAgreement = _existingagreements.Item(_LastSelectedCAKey)
                TreeView.SelectedNode = lastSelectedCA.LinkedTreeNode
                AView.ShowAgreement(lastSelectedCA.OptionsFilePath, lastSelectedCA.CAGuid)
            Catch ex As Exception
                TreeView.SelectedNode = Nothing
                AView.Reset()
            End Try
        Else
            TreeView.SelectedNode = Nothing
            AView.Reset()
        End If


    End Sub

    ''' <summary>
    ''' Adds one agreement node under the given category node and picks its icon. A group agreement
    ''' that has run with 0 failures gets index 2 if it has incomplete members, otherwise 3. A run
    ''' group agreement with any failures gets 4. A non-group agreement that has run gets 3 with 0
    ''' failures and 4 otherwise. An agreement that has not run gets ImageIndex, which defaults to
    ''' 1. Finally the node is stored on the agreement so it can be reselected.
    ''' </summary>
    Private Sub addNode(Ca As ConnectionAgreement, Name As String, Key As String, RootNode As TreeNode, Nodetag As Object, Optional ReName As String = "", Optional ImageIndex As Integer = 1)
        Dim AgreementNode As TreeNode
        If Not ReName = String.Empty Then
            AgreementNode = RootNode.Nodes.Add(Key, ReName, ImageIndex)
        Else
            AgreementNode = RootNode.Nodes.Add(Key, Name, ImageIndex)
        End If

        ' Nodetag must be a ConnectionAgreement. Any other object makes DirectCast throw
        ' InvalidCastException.
        If DirectCast(Nodetag, ConnectionAgreement).HasRun Then
            If DirectCast(Nodetag, ConnectionAgreement).AgreementType = iBase.FilterSearchType.MailEnabledGroup Then
                If DirectCast(Nodetag, ConnectionAgreement).NumberFailed = 0 Then
                    If DirectCast(Nodetag, ConnectionAgreement).HasIncompleteMembers Then
                        ' SelectedImageIndex is set to the same value, so the icon does not change
                        ' when the node is selected.
                        AgreementNode.ImageIndex = 2
                        AgreementNode.SelectedImageIndex = 2
                        AgreementNode.ToolTipText = "This group agreement HAS incomplete members"
                    Else
                        AgreementNode.ImageIndex = 3
                        AgreementNode.SelectedImageIndex = 3
                        AgreementNode.ToolTipText = "This group agreement has NO incomplete members"
                    End If
                Else
                    AgreementNode.ImageIndex = 4
                    AgreementNode.SelectedImageIndex = 4
                    AgreementNode.ToolTipText = "This group agreement HAS failed groups"
                End If
            Else
                If DirectCast(Nodetag, ConnectionAgreement).NumberFailed = 0 Then
                    AgreementNode.ImageIndex = 3
                    AgreementNode.SelectedImageIndex = 3
                    AgreementNode.ToolTipText = "This agreement has NO failed objects"
                Else
                    AgreementNode.ImageIndex = 4
                    AgreementNode.SelectedImageIndex = 4
                    AgreementNode.ToolTipText = "This agreement HAS failed objects"
                End If
            End If
        Else
            AgreementNode.ImageIndex = ImageIndex
            AgreementNode.SelectedImageIndex = ImageIndex
            AgreementNode.ToolTipText = "This agreement is new or has not been run yet"
        End If
        ' Click and menu handlers recover the agreement from this Tag, and Ca.LinkedTreeNode
        ' points back at the node, so the pair links both ways.
        AgreementNode.Tag = Nodetag
        Ca.LinkedTreeNode = AgreementNode
    End Sub

    ''' <summary>
    ''' One instance per agreement folder, created by DoFetchAgreements. The constructor fixes the
    ''' paths. DoTreeView fills the run-state and type fields from the options file, and addNode
    ''' sets LinkedTreeNode. DoFetchAgreements passes an empty Name and the folder name as CAGuid,
    ''' so display code uses CARename or CAGuid rather than Name.
    ''' </summary>
    Public Class ConnectionAgreement
        Private _Name As String
        Private _FullPath As String
        Private _CAGuid As String
        Private _OptionsFilePath As String
        Private _PropsPath As String
        Private _LogsDir As String
        ''' <summary>
        ''' An empty string means no custom name was saved in name.dat.
        ''' </summary>
        Private _CARename As String = String.Empty
        Private _LinkedTreeNode As TreeNode = Nothing
        Private _AgreementType As iBase.FilterSearchType
        Private _HasGroupResultData As Boolean = False
        Private _HasIncompleteMembers As Boolean = False
        Private _GroupResultDataFilePath As String = String.Empty
        Private _NumberFailed As Integer = 0
        Private _NumberCompleted As Integer = 0
        Private _NumberSkipped As Integer = 0
        Private _HasRun As Boolean = False
        Private _UseUSNBasedTracking As Boolean = False

        Public Property UseUSNBasedTracking As Boolean
            Get
                Return _UseUSNBasedTracking
            End Get
            Set(value As Boolean)
                _UseUSNBasedTracking = value
            End Set
        End Property

        Public Property HasRun As Boolean
            Get
                Return _HasRun
            End Get
            Set(value As Boolean)
                _HasRun = value
            End Set
        End Property

        Public Property NumberFailed As Integer
            Get
                Return _NumberFailed
            End Get
            Set(value As Integer)
                _NumberFailed = value
            End Set
        End Property

        Public Property NumberCompleted As Integer
            Get
                Return _NumberCompleted
            End Get
            Set(value As Integer)
                _NumberCompleted = value
            End Set
        End Property

        Public Property NumberSkipped As Integer
            Get
                Return _NumberSkipped
            End Get
            Set(value As Integer)
                _NumberSkipped = value
            End Set
        End Property

        Public Property HasGroupResultData As Boolean
            Get
                Return _HasGroupResultData
            End Get
            Set(value As Boolean)
                _HasGroupResultData = value
            End Set
        End Property

        Public Property HasIncompleteMembers As Boolean
            Get
                Return _HasIncompleteMembers
            End Get
            Set(value As Boolean)
                _HasIncompleteMembers = value
            End Set
        End Property

        Public Property GroupResultDataFilePath As String
            Get
                Return _GroupResultDataFilePath
            End Get
            Set(value As String)
                _GroupResultDataFilePath = value
            End Set
        End Property

        Public Property AgreementType As iBase.FilterSearchType
            Get
                Return _AgreementType
            End Get
            Set(value As iBase.FilterSearchType)
                _AgreementType = value
            End Set
        End Property

        Public Property LinkedTreeNode As TreeNode
            Get
                Return _LinkedTreeNode
            End Get
            Set(value As TreeNode)
                _LinkedTreeNode = value
            End Set
        End Property

        Public Property CARename As String
            Get
                Return _CARename
            End Get
            Set(value As String)
                _CARename = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property

        Public Property FullPath As String
            Get
                Return _FullPath
            End Get
            Set(value As String)
                _FullPath = value
            End Set
        End Property

        Public Property CAGuid As String
            Get
                Return _CAGuid
            End Get
            Set(value As String)
                _CAGuid = value
            End Set
        End Property

        Public Property OptionsFilePath As String
            Get
                Return _OptionsFilePath
            End Get
            Set(value As String)
                _OptionsFilePath = value
            End Set
        End Property

        Public Property PropsPath As String
            Get
                Return _PropsPath
            End Get
            Set(value As String)
                _PropsPath = value
            End Set
        End Property

        Public Property LogsDir As String
            Get
                Return _LogsDir
            End Get
            Set(value As String)
                _LogsDir = value
            End Set
        End Property

        ''' <summary>
        ''' Argument order is display name, folder path, key, options file, props file, logs folder.
        ''' The key comes third, after the path, so callers must not swap it with the first
        ''' argument.
        ''' </summary>
        Public Sub New(Name As String, Path As String, guid As String, optionsfile As String, propspath As String, Logsdir As String)
            _CAGuid = guid
            _Name = Name
            _FullPath = Path
            _OptionsFilePath = optionsfile
            _PropsPath = propspath
            _LogsDir = Logsdir
        End Sub
    End Class

    ''' <summary>
    ''' Snapshot read from one agreement's options file plus its group report folder. The totals and
    ''' LastRun are filled only when the options show the agreement has run; otherwise they keep
    ''' their defaults of 0.
    ''' </summary>
    Private Class agreementdetails
        Public AgreementType As iBase.FilterSearchType
        Public IsGroupMode As Boolean
        Public HasRun As Boolean = False
        Public SourceDCName As String
        Public TargetDcName As String
        Public Description As String
        Public LastRun As DateTime
        Public TotalProcessed As Integer
        Public TotalSkipped As Integer
        Public totalCompleted As Integer
        Public TotalFailed As Integer
        Public TargetObjectType As iBase.ObjectType
        Public HasGroupResultData As Boolean = False
        Public HasIncompleteMembers As Boolean = False
        Public GroupResultDataFilePath As String = String.Empty
        Public UseUSNBasedTracking As Boolean = False
    End Class

    ''' <summary>
    ''' AgreementLocation is the options file path, and its parent folder is the agreement folder.
    ''' For ...\CA-x\options.dat the group data is looked for under ...\CA-x\Group Reports. Any
    ''' exception, whether from deserializing or from a missing credentials object, makes the
    ''' function return Nothing, which DoTreeView files under Has Errors.
    ''' </summary>
    Private Function GetAgreementDetails(AgreementLocation As String) As agreementdetails
        Dim Result As agreementdetails = Nothing
        Try
            Dim options As options = options.DeSerializeFromFile(AgreementLocation)
            Result = New agreementdetails
            Result.AgreementType = options.SourceFilter.SearchType
            Result.UseUSNBasedTracking = options.UseUSNBasedObjectTracking
            Result.IsGroupMode = options.IsGroupMode
            Result.HasRun = options.HasRun
            Result.SourceDCName = options.SourceCreds.ServerName
            Result.TargetDcName = options.TargetCreds.ServerName
            Result.Description = options.AgreementDescription
            If options.HasRun Then
                Result.LastRun = options.LastRun
                Result.totalCompleted = options.TotalCompleted
                Result.TotalFailed = options.TotalFailed
                Result.TotalProcessed = options.TotalProcessed
                Result.TotalSkipped = options.TotalSkippedAsAlreadyMigrated
            End If
            Result.TargetObjectType = options.TargetObjectType

            ' Group report data is optional. HasGroupResultData becomes True only when
            ' GroupResultDataFilePath names a file that exists, and the group report menu items
            ' depend on it.
            If IO.Directory.Exists(IO.Path.GetDirectoryName(AgreementLocation) & "\Group Reports") Then
                If IO.File.Exists(IO.Path.GetDirectoryName(AgreementLocation) & "\Group Reports\GroupMemberResults.Data.xml") Then
                    Result.HasGroupResultData = True
                    Result.GroupResultDataFilePath = IO.Path.GetDirectoryName(AgreementLocation) & "\Group Reports\GroupMemberResults.Data.xml"
                Else
                    Result.HasGroupResultData = False
                End If

                ' Any file ending in .Incomplete marks the agreement as having incomplete members.
                ' This check runs even when the results XML is missing, but the context menu
                ' offers the incomplete-members report only when HasGroupResultData is True.
                If IO.Directory.GetFiles(IO.Path.GetDirectoryName(AgreementLocation) & "\Group Reports", "*.Incomplete").Length <> 0 Then
                    Result.HasIncompleteMembers = True
                End If
            End If
        Catch ex As Exception
            Result = Nothing
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Toolbar items are dispatched by their Name. Refresh performs the same rescan and rebuild as
    ''' WorkerComplete, in the same order.
    ''' </summary>
    Private Sub ToolStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked
        Select Case e.ClickedItem.Name
            Case "TSRefresh"
                DoFetchAgreements()
                DoTreeView()
            Case "tsNewAgreement"
                If Not IsLicensed() Then
                    Exit Sub
                End If

                Try
                    ' SynchConfig.exe is started with no argument for a new agreement. Unlike
                    ' editAgreement, this path leaves the form enabled, and WorkerComplete
                    ' refreshes the tree when the tool exits so the new folder appears.
                    Dim proc As New Process
                    proc.StartInfo.FileName = My.Application.Info.DirectoryPath & "\SynchConfig.exe"
                    ' Process raises Exited only when EnableRaisingEvents is True, and
                    ' WorkerComplete depends on that event to refresh the tree.
                    proc.EnableRaisingEvents = True

                    proc.Start()
                    Workers.Add(proc)
                    AddHandler proc.Exited, AddressOf WorkerComplete
                Catch ex As Exception
                    MsgBox("Error trying to modify agreement. " & ex.Message.ToString, MsgBoxStyle.Critical, "Error")
                    Me.Enabled = True
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Process.Exited is raised on a thread-pool thread, so this handler moves its work onto the UI thread.
    ''' Two tools can exit at nearly the same moment, and the named mutex makes their refreshes run
    ''' one at a time. A named mutex is visible system-wide, so it also serialises against other
    ''' running instances of this console.
    ''' </summary>
    Private Sub WorkerComplete(sender As Object, e As EventArgs)
        ' Process.Exited arrives on a pool thread. Re-posting through BeginInvoke makes everything
        ' below run on the UI thread that owns the tree and the Workers list.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(Sub()
                                                 WorkerComplete(sender, e)
                                             End Sub))
            Return
        End If
        Try
            ' The mutex is waited on here on the UI thread, so the form stays unresponsive until
            ' any other holder releases it. The Using block releases it on this same thread, which
            ' a mutex requires.
            Using k As New MutexThis("Ellerix.CA.WorkerComplete")
                ' sender is the Process that exited. Removing the handler and disposing it here
                ' pairs with the AddHandler at each launch site.
                Workers.Remove(sender)
                RemoveHandler DirectCast(sender, Process).Exited, AddressOf WorkerComplete
                sender.Dispose()
                sender = Nothing
                ' The rescan picks up whatever the finished tool wrote, such as new run totals, a
                ' new agreement folder or group report files, so the icons and counts update.
                DoFetchAgreements()
                DoTreeView()
            End Using
        Catch ex As Exception

        Finally
            ' The form is re-enabled whatever happened above, because editAgreement disables it
            ' while SynchConfig runs. Errors in the refresh are swallowed by the empty Catch.
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(Sub()
                                                Me.Enabled = True
                                            End Sub))
            Else
                Me.Enabled = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Label editing is switched on only by the rename menu and switched off here at once. e.Label
    ''' is Nothing when the edit is cancelled, and nothing is written then. A label equal to the
    ''' node's key, the folder name, writes nothing. A failed write cancels the edit, so the old
    ''' text returns. CARename itself changes only at the next rescan.
    ''' </summary>
    Private Sub TreeView_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles TreeView.AfterLabelEdit
        TreeView.LabelEdit = False
        If Not e.Label Is Nothing Then
            Try
                If Not e.Node.Name = e.Label Then
                    If TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
                        IO.File.WriteAllText(CType(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & "\name.dat", e.Label)
                    End If
                End If
            Catch ex As Exception
                e.CancelEdit = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Records the selection so DoTreeView can restore it after a rebuild. The late-bound CAGUID
    ''' access resolves to the CAGuid property, because Visual Basic member lookup ignores case.
    ''' </summary>
    Private Sub TreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView.AfterSelect
        _lastSelectedNode = e.Node
        If Not e.Node.Tag Is Nothing AndAlso TypeOf (e.Node.Tag) Is ConnectionAgreement Then
            _LastSelectedCAKey = DirectCast(e.Node.Tag, Object).CAGUID
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the agreement view after keyboard navigation. Any key release re-reads the
    ''' selected node. With no node selected, the null reference is caught and the view is reset.
    ''' </summary>
    Private Sub TreeView_KeyUp(sender As Object, e As KeyEventArgs) Handles TreeView.KeyUp
        Try
            If Not TreeView.SelectedNode.Tag Is Nothing Then
                If TypeOf (TreeView.SelectedNode.Tag) Is String Then
                    AView.Reset()
                Else
                    If TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
                        Dim selectedCA As ConnectionAgreement = DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement)
                        AView.ShowAgreement(selectedCA.OptionsFilePath, selectedCA.CAGuid)
                    End If
                End If
            End If
        Catch ex As Exception
            Try
                AView.Reset()
            Catch ex2 As Exception

            End Try
        End Try
    End Sub

    Private Sub TreeView_MarginChanged(sender As Object, e As EventArgs) Handles TreeView.MarginChanged

    End Sub

    ''' <summary>
    ''' A right-click selects the node and opens the menu that fits its tag: the root menu for the
    ''' root, the agreement menu for agreements, and nothing for category nodes. Any other button
    ''' shows the agreement, or clears the view for a category node.
    ''' </summary>
    Private Sub TreeView_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView.NodeMouseClick
        'turn off label edit in case mnyConnectAgreements was displayed and the mouse wasnt moved right away
        TreeView.LabelEdit = False

        If e.Node Is Nothing Then Return

        If e.Button = MouseButtons.Right Then
            If Not e.Node.Tag Is Nothing Then

                If TypeOf (e.Node.Tag) Is String Then
                    TreeView.SelectedNode = e.Node
                    If e.Node.Tag = RootNodeKey Then
                        ' The root menu is withheld until DoTreeView has created the agreements
                        ' dataset.
                        If _DsAgreements Is Nothing Then Return

                        Dim p As Point = New Point(e.X, e.Y)
                        TreeView.SelectedNode = e.Node
                        mnyRootNode.Show(TreeView, p)
                    End If
                Else
                    If TypeOf (e.Node.Tag) Is ConnectionAgreement Then
                        Dim p As Point = New Point(e.X, e.Y)
                        TreeView.SelectedNode = e.Node
                        mnyConnectAgreements.Show(TreeView, p)
                    End If
                End If
            Else
                Return
            End If
        Else
            If Not e.Node.Tag Is Nothing Then
                If TypeOf (e.Node.Tag) Is String Then
                    AView.Reset()
                Else
                    If TypeOf (e.Node.Tag) Is ConnectionAgreement Then
                        Dim selectedCA As ConnectionAgreement = DirectCast(e.Node.Tag, ConnectionAgreement)
                        AView.ShowAgreement(selectedCA.OptionsFilePath, selectedCA.CAGuid)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub RemoveAgreementToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveAgreementToolStripMenuItem.Click
        RemoveAgreement()
    End Sub

    ''' <summary>
    ''' Confirms with the node's visible text, which is the custom name when set, before deleting
    ''' anything.
    ''' </summary>
    Private Sub RemoveAgreement()
        If Not IsLicensed() Then
            Exit Sub
        End If

        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            If MsgBox("Are you sure you want to delete the connection agreement " & TreeView.SelectedNode.Text, MsgBoxStyle.YesNo, "Confirm remove agreement") = MsgBoxResult.Yes Then
                DeleteAgreement(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the currently selected agreement's whole folder recursively, including options,
    ''' schema, logs and reports, and then rescans. The selection is then gone, so the rebuild's
    ''' reselection fails and the view is reset.
    ''' </summary>
    Private Sub DeleteAgreement(CA As ConnectionAgreement)
        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            Try
                IO.Directory.Delete(CType(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath, True)
                DoFetchAgreements()
                DoTreeView()
            Catch ex As Exception
                MsgBox("Error deleting agreement. The error was: " & ex.Message.ToString, MsgBoxStyle.Critical, "Error during delete")
            End Try
        End If
    End Sub

    Private Sub OpenAgreementFolderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenAgreementFolderToolStripMenuItem.Click
        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            Try
                ' Starting a process on a folder path opens it through the shell, showing the
                ' agreement folder to the user.
                Process.Start(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath)
            Catch ex As Exception
                MsgBox("Could not open agreement location. " & ex.Message)
            End Try
        End If
    End Sub

    Private Sub ViewLogsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewLogsToolStripMenuItem.Click
        ShowLogs()
    End Sub

    Private Sub ShowLogs()
        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            Try
                ' The logs folder is created first, so agreements that have never run can still be
                ' opened instead of failing.
                If Not IO.Directory.Exists(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).LogsDir) Then
                    IO.Directory.CreateDirectory(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).LogsDir)
                End If
                Process.Start(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).LogsDir)
            Catch ex As Exception
                MsgBox("Could not open agreement logs location. " & ex.Message)
            End Try
        End If
    End Sub

    Private Sub RunAgreementToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RunAgreementToolStripMenuItem.Click
        RunAgreement()
    End Sub

    ''' <summary>
    ''' Starts the engine with the agreement folder as its single argument. The quotes keep paths
    ''' with spaces intact. The form stays enabled, so several agreements can run at once, and each
    ''' exit triggers its own refresh through WorkerComplete.
    ''' </summary>
    Private Sub RunAgreement()
        If Not IsLicensed() Then
            Exit Sub
        End If

        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            Try
                ' The executable's presence is checked first, so a missing engine gives a specific
                ' message instead of a Start exception.
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\Ellerix.Staging.Engine.exe") Then
                    Dim proc As New Process
                    proc.StartInfo.FileName = My.Application.Info.DirectoryPath & "\Ellerix.Staging.Engine.exe"
                    proc.StartInfo.Arguments = """" & DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & """"
                    proc.EnableRaisingEvents = True
                    proc.Start()
                    Workers.Add(proc)
                    AddHandler proc.Exited, AddressOf WorkerComplete
                Else
                    MsgBox("The SynchEngine.exe file is missing. Please restore this file or repair the installation", MsgBoxStyle.Critical, "Missing SynchEngine.exe")
                End If

            Catch ex As Exception
                MsgBox("Error starting the SynchEngine to execute the agreement now. The error was: " & ex.Message, MsgBoxStyle.Critical, "Cant execute now")
            End Try
        End If
    End Sub

    Private Sub SchemaPropertyEditorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SchemaPropertyEditorToolStripMenuItem.Click
        ' The editor opens only when props.dat exists in the selected folder. Count is used as a
        ' condition, so an empty collection (0) never shows the dialog. The file is rewritten only
        ' when the dialog returns OK and reports changed data.
        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement AndAlso IO.File.Exists(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & "\props.dat") Then
            Dim schemaprops As New FrmSchemaProps
            Dim PropsCollection As New PropsCollection
            PropsCollection.DeSerializeFromFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & "\props.dat")
            If PropsCollection.Count Then
                schemaprops.Props = PropsCollection
                If schemaprops.ShowDialog(Me) = DialogResult.OK Then
                    If schemaprops.DataChanged Then
                        Try
                            PropsCollection.SerializeToFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & "\props.dat")
                        Catch ex As Exception
                            MsgBox("Error saving property changes to disk. The error was: " & ex.Message.ToString)
                        End Try
                    End If
                End If
            End If
            ' The dialog is disposed on every path that created it, whether or not it was shown.
            schemaprops.Dispose()
        End If
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        If MsgBox("Are you sure you want to exit?", MsgBoxStyle.YesNo, "Close?") = MsgBoxResult.No Then Exit Sub
        Me.Close()
    End Sub

    Private Sub EditAgreementToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditAgreementToolStripMenuItem.Click
        editAgreement()
    End Sub

    ''' <summary>
    ''' Returns True when the application is licensed. Otherwise it shows the licence message and
    ''' returns False, and every caller exits early on False.
    ''' </summary>
    Private Function IsLicensed() As Boolean
        If My.Application.IsLicensed Then
            Return True
        Else
            MsgBox("You must have at least 1 Ellerix Migration Suite for Exchange license in order to use the Ellerix Collaboration Suite for Exchange. Please contact sales@vendor.example if you need more licenses.", MsgBoxStyle.Exclamation, "No license")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Opens SynchConfig.exe on the selected agreement folder and disables the form until
    ''' WorkerComplete re-enables it when the editor exits. If Start throws, the form is re-enabled
    ''' at once because no exit event will follow.
    ''' </summary>
    Private Sub editAgreement()
        If Not IsLicensed() Then
            Exit Sub
        End If

        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            If IO.File.Exists(My.Application.Info.DirectoryPath & "\SynchConfig.exe") Then
                Try
                    Dim proc As New Process
                    proc.StartInfo.Arguments = """" & DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & """"
                    proc.StartInfo.FileName = My.Application.Info.DirectoryPath & "\SynchConfig.exe"
                    proc.EnableRaisingEvents = True
                    proc.Start()
                    Workers.Add(proc)
                    AddHandler proc.Exited, AddressOf WorkerComplete
                    Me.Enabled = False
                Catch ex As Exception
                    MsgBox("Error trying to modify agreement. " & ex.Message.ToString, MsgBoxStyle.Critical, "Error")
                    Me.Enabled = True
                End Try
            Else
                MsgBox("The SynchConfig.exe file is missing. Please restore this file or repair the installation", MsgBoxStyle.Critical, "Missing SynchEngine.exe")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns label editing on only for this one edit. TreeView_AfterLabelEdit and the next node
    ''' click turn it off again, so ordinary clicks never start a rename.
    ''' </summary>
    Private Sub RenameAgreementToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameAgreementToolStripMenuItem.Click
        If Not IsLicensed() Then
            Exit Sub
        End If

        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            TreeView.LabelEdit = True
            TreeView.SelectedNode.BeginEdit()
        End If
    End Sub

    ''' <summary>
    ''' Clones the selected agreement into a new folder named CA- plus a fresh GUID. It copies
    ''' options.dat and props.dat, adds a run shortcut, prefixes any custom name, and resets the run
    ''' totals in the copy. Then it rescans and selects the clone. On any failure the new folder is
    ''' deleted, and the errors of that cleanup are ignored.
    ''' </summary>
    Private Sub CloneAgreementToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CloneAgreementToolStripMenuItem1.Click
        If Not IsLicensed() Then
            Exit Sub
        End If

        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            'get a new directory
            Dim newAgreementDir As IO.DirectoryInfo = Nothing
            Try
                newAgreementDir = IO.Directory.CreateDirectory(Common.ConnectionAgreementDir & "\CA-" & GUID.NewGuid.ToString)
                'copy the options.dat
                IO.File.Copy(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & "\options.dat", newAgreementDir.FullName & "\options.dat")
                'Copy the Props.dat
                IO.File.Copy(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & "\props.dat", newAgreementDir.FullName & "\props.dat")

                ' The folder name has no extension, so GetFileNameWithoutExtension returns it
                ' whole, for example CA-<guid>. That is also the key DoFetchAgreements uses, which
                ' the lookup below relies on.
                CreateShortCut(newAgreementDir.FullName, IO.Path.GetFileNameWithoutExtension(newAgreementDir.FullName))

                'Copy the agreement name if one was given...
                If IO.File.Exists(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & "\name.dat") Then
                    ' The clone's name is derived from the source's name.dat, so a source named HR
                    ' Users becomes Clone of - HR Users. Without name.dat the clone shows its
                    ' folder name.
                    IO.File.WriteAllText(newAgreementDir.FullName & "\name.dat", "Clone of - " & IO.File.ReadAllText(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & "\name.dat"))
                End If

                'set the run state to not be run and reset as clean...
                Dim newoptions As options = options.DeSerializeFromFile(newAgreementDir.FullName & "\options.dat")
                ' The copied options still carry the source's run history. Clearing it here makes
                ' the clone show the not-run icon and empty totals.
                newoptions.HasRun = False
                newoptions.LastTotalRunTime = New System.TimeSpan
                newoptions.TotalCompleted = 0
                newoptions.TotalFailed = 0
                newoptions.TotalProcessed = 0
                newoptions.TotalSkippedAsAlreadyMigrated = 0
                newoptions.SerializeToFile(newAgreementDir.FullName & "\options.dat")

                DoFetchAgreements()
                DoTreeView()

                ' Both files were copied under the exact names DoFetchAgreements looks for, so the
                ' clone is found under its folder name. If it were missing, Item would throw and
                ' the clone would be rolled back.
                Dim newConnectionAgreement As ConnectionAgreement = _existingagreements.Item(IO.Path.GetFileNameWithoutExtension(newAgreementDir.FullName))
                If Not newConnectionAgreement.LinkedTreeNode Is Nothing Then
                    TreeView.SelectedNode = newConnectionAgreement.LinkedTreeNode
                    AView.ShowAgreement(newConnectionAgreement.OptionsFilePath, newConnectionAgreement.CAGuid)
                End If

            Catch ex As Exception
                Try
                    newAgreementDir.Delete(True)
                Catch ex2 As Exception

                End Try
                MsgBox("Error trying to clone agreement. " & ex.Message.ToString, MsgBoxStyle.Critical, "Error")
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Writes RunAgreement.lnk into the agreement folder, not onto the desktop. The shortcut starts
    ''' the engine with the quoted folder path as its argument and the folder as its working
    ''' directory, so it reproduces RunAgreement outside this console. It returns False on any COM
    ''' or file error.
    ''' </summary>
    Public Function CreateShortCut(ShortCutPath As String, AgreementName As String) As Boolean
        Try
            Dim WshShell As New IWshRuntimeLibrary.WshShell
            Dim strDesktopPath As String = ""
            strDesktopPath = WshShell.SpecialFolders.Item("Desktop")
            Dim MyShortcut As IWshRuntimeLibrary.IWshShortcut = WshShell.CreateShortcut(ShortCutPath & "\RunAgreement.lnk")
            MyShortcut.TargetPath = My.Application.Info.DirectoryPath & "\Ellerix.Staging.Engine.exe" 'Specify target application (can also be another shortcut)
            MyShortcut.WindowStyle = 1I 'Normal - the application's window will have the input focus and be restored to its original size and position.
            MyShortcut.Description = "Run " & AgreementName & " connection agreement"
            MyShortcut.WorkingDirectory = ShortCutPath
            ' The ", 0" suffix selects the first icon inside the executable.
            MyShortcut.IconLocation = My.Application.Info.DirectoryPath & "\Ellerix.Staging.Engine.exe, 0" 'Specify icon location
            MyShortcut.Arguments = """" & ShortCutPath & """"
            MyShortcut.Save()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub RunAgreementWMergeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RunAgreementWMergeToolStripMenuItem.Click
        RunAgreementInMergeMode()
    End Sub

    ''' <summary>
    ''' Asks for confirmation before checking the selection. It then saves
    ''' TreatMatchingObjectsAsMatch as True and FailObjectifTargetExists as False in the options
    ''' file before starting the engine, so the engine reads them from disk. This form puts them
    ''' back to False and True only when the launch fails.
    ''' </summary>
    Private Sub RunAgreementInMergeMode()
        If Not IsLicensed() Then
            Exit Sub
        End If

        If MsgBox("Are you sure you would like to run this agreement with the merge option enabled?", MsgBoxStyle.YesNo, "Confirm start with merge option!") = MsgBoxResult.No Then Exit Sub

        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            Try
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\Ellerix.Staging.Engine.exe") Then
                    ' The options must be written before Start, because the engine process reads
                    ' the agreement from disk.
                    Dim options As options = options.DeSerializeFromFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).OptionsFilePath)
                    options.TreatMatchingObjectsAsMatch = True
                    options.FailObjectifTargetExists = False
                    options.SerializeToFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).OptionsFilePath)
                    Dim proc As New Process
                    proc.StartInfo.FileName = My.Application.Info.DirectoryPath & "\Ellerix.Staging.Engine.exe"
                    proc.StartInfo.Arguments = """" & DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & """"
                    proc.EnableRaisingEvents = True
                    proc.Start()
                    Workers.Add(proc)
                    AddHandler proc.Exited, AddressOf WorkerComplete
                Else
                    MsgBox("The SynchEngine.exe file is missing. Please restore this file or repair the installation", MsgBoxStyle.Critical, "Missing SynchEngine.exe")
                End If

            Catch ex As Exception
                MsgBox("Error starting the SynchEngine to execute the agreement now. The error was: " & ex.Message, MsgBoxStyle.Critical, "Cant execute now")
                Try
                    'The settings were already flipped, so reset them as back to the default.
                    Dim options As options = options.DeSerializeFromFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).OptionsFilePath)
                    options.TreatMatchingObjectsAsMatch = False
                    options.FailObjectifTargetExists = True
                    options.SerializeToFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).OptionsFilePath)
                Catch ex2 As Exception
                    MsgBox("Warning, could not set the merge option back to the defaults. Please edit the agreement and correct this now.", MsgBoxStyle.Critical, "Error defaulting the settings back to normal.")
                End Try
            End Try
        End If
    End Sub

#Region "Reports"
    ''' <summary>
    ''' Rebuilds the tree first so _DsAgreements reflects the current options files. No rescan is
    ''' done, so new or deleted folders appear only after a refresh. The report dialog binds to the
    ''' rebuilt dataset.
    ''' </summary>
    Private Sub RunAgreementInventoryReport()
        DoTreeView()
        Using R As New FrmGridviewInventory
            R.TblAgreementsBindingSource.DataSource = _DsAgreements
            R.ShowDialog(Me)
        End Using
    End Sub

#End Region

    Private Sub TsRunAgreementReport_Click(sender As Object, e As EventArgs) Handles TsRunAgreementReport.Click
        RunAgreementInventoryReport()
    End Sub

    ''' <summary>
    ''' Named-mutex wrapper whose constructor blocks until the mutex is owned and whose Dispose
    ''' releases it. Backslashes are replaced because the system treats a backslash in a mutex name
    ''' as a namespace separator, and colons are replaced along with them. If WaitOne throws
    ''' AbandonedMutexException, ownership has still passed to this thread, so the empty catch
    ''' leaves the caller holding the mutex.
    ''' </summary>
    Private Class MutexThis
        Implements IDisposable
        Dim disposedValue As Boolean = False        ' To detect redundant calls
        Private m As Mutex
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
        ''' <summary>
        ''' Release errors are swallowed, for example when the mutex is not owned by this thread.
        ''' Close runs after them either way, and a second call does nothing because disposedValue
        ''' is already set.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Not m Is Nothing Then
                        Try
                            m.ReleaseMutex()
                        Catch ex As Exception

                        End Try
                        m.Close()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub
        Public Sub New(ByVal Name As String)
            Try
                Name = Name.Replace(":", "_").Replace("\", "_")
                ' initiallyOwned is False, so a new or existing mutex is only opened here, and
                ' ownership comes solely from the WaitOne below, which has no timeout.
                m = New System.Threading.Mutex(False, Name)
                If Not m Is Nothing Then
                    m.WaitOne()
                End If
            Catch ex As AbandonedMutexException

            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Holds the copied agreement's type and its props path. Only the path is kept, so Paste copies
    ''' the file as it is at paste time, not as it was when Copy was used.
    ''' </summary>
    Private Class CopyPasteSchema
        Public AgreementClass As iBase.FilterSearchType
        Public SchemaPropsToCopyPath As String
    End Class

    ''' <summary>
    ''' Copy is possible only from an agreement node. It replaces any earlier copy source.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        If Not IsLicensed() Then
            Exit Sub
        End If

        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            _Copy = New CopyPasteSchema
            _Copy.SchemaPropsToCopyPath = DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).PropsPath
            _Copy.AgreementClass = DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).AgreementType
        End If
    End Sub

    ''' <summary>
    ''' Runs each time the agreement menu opens. It refreshes Paste's state, sets the USN item's
    ''' text from the selected agreement, which TsUsnTracking_Click later reads to choose the
    ''' direction, and enables the report items only when their data files exist.
    ''' </summary>
    Private Sub mnyConnectAgreements_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mnyConnectAgreements.Opening
        DoCopyPasteMenuItemEnableDisableCheck()

        If Not TreeView.SelectedNode Is Nothing Then
            If TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
                If DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).UseUSNBasedTracking Then
                    TsUsnTracking.Text = "Disable USN tracking"
                Else
                    TsUsnTracking.Text = "Enable USN tracking"
                End If
                ' Group reports need both a group agreement and a results file. The
                ' incomplete-members item is set only inside that branch; elsewhere its parent
                ' item is disabled instead.
                If DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).AgreementType = iBase.FilterSearchType.MailEnabledGroup Then
                    'we can get more info about the objects if this is a group report
                    If DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).HasGroupResultData Then
                        GroupReportsToolStripMenuItem.Enabled = True
                        If DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).HasIncompleteMembers Then
                            IncompleteGroupMembersReportToolStripMenuItem.Enabled = True
                        Else
                            IncompleteGroupMembersReportToolStripMenuItem.Enabled = False
                        End If
                    Else
                        GroupReportsToolStripMenuItem.Enabled = False
                    End If
                Else
                    GroupReportsToolStripMenuItem.Enabled = False
                End If

                ' The user and contact reports read users.data from the agreement folder, so they
                ' are offered only when that file exists.
                If IO.File.Exists((DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & "\users.data")) Then
                    UserAndContactReportsToolStripMenuItem.Enabled = True
                Else
                    UserAndContactReportsToolStripMenuItem.Enabled = False
                End If
            Else
                GroupReportsToolStripMenuItem.Enabled = False
                UserAndContactReportsToolStripMenuItem.Enabled = False
            End If
        Else
            GroupReportsToolStripMenuItem.Enabled = False
            UserAndContactReportsToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Decides whether the copied schema fits the selected agreement. The cases are tried in order,
    ''' so an identical type matches first and is always allowed. A Custom target then accepts
    ''' nothing else. User, mailbox and contact targets accept any source except a group, so a
    ''' contact target accepts a mailbox-user schema but not a group schema. A group target accepts
    ''' only a group source.
    ''' </summary>
    Private Sub DoCopyPasteMenuItemEnableDisableCheck()
        If _Copy Is Nothing Then
            PasteAgreementSchemaToolStripMenuItem.Enabled = False
            Exit Sub
        End If

        If Not TreeView.SelectedNode Is Nothing Then
            If TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
                Select Case DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).AgreementType
                    Case _Copy.AgreementClass
                        PasteAgreementSchemaToolStripMenuItem.Enabled = True
                        Exit Sub
                    Case iBase.FilterSearchType.Custom
                        PasteAgreementSchemaToolStripMenuItem.Enabled = False
                    Case iBase.FilterSearchType.MailboxEnabledUser, iBase.FilterSearchType.MailEnabledContact, iBase.FilterSearchType.MailEnabledUser
                        If Not _Copy.AgreementClass = iBase.FilterSearchType.MailEnabledGroup Then
                            PasteAgreementSchemaToolStripMenuItem.Enabled = True
                        Else
                            PasteAgreementSchemaToolStripMenuItem.Enabled = False
                        End If
                    Case iBase.FilterSearchType.MailEnabledGroup
                        If _Copy.AgreementClass = iBase.FilterSearchType.MailEnabledGroup Then
                            PasteAgreementSchemaToolStripMenuItem.Enabled = True
                        Else
                            PasteAgreementSchemaToolStripMenuItem.Enabled = False
                        End If
                    Case Else
                        PasteAgreementSchemaToolStripMenuItem.Enabled = False
                End Select
            Else
                PasteAgreementSchemaToolStripMenuItem.Enabled = False
            End If
        Else
            PasteAgreementSchemaToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The type check is not repeated here, so it relies on the menu's enabled state. The target's
    ''' schema is first copied to props.dat.bak, overwriting any older backup, and then replaced by
    ''' the source file. If either copy fails, the message shows the full exception text.
    ''' </summary>
    Private Sub PasteAgreementSchemaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteAgreementSchemaToolStripMenuItem.Click
        If Not IsLicensed() Then
            Exit Sub
        End If

        If Not TreeView.SelectedNode Is Nothing Then
            If Not _Copy Is Nothing Then
                If TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
                    If MsgBox("Are you sure you want to replace this Agreements schema with the copied one? Note: This is permanent and cannot be undone!!", MsgBoxStyle.YesNo, "Confirm paste") = MsgBoxResult.Yes Then
                        Try
                            Dim ta As ConnectionAgreement = DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement)
                            IO.File.Copy(ta.PropsPath, ta.PropsPath & ".bak", True)
                            IO.File.Copy(_Copy.SchemaPropsToCopyPath, ta.PropsPath, True)
                            ta = Nothing
                        Catch ex As Exception
                            MsgBox("Are error occurred during the copy operation. " & ex.ToString, MsgBoxStyle.Critical, "Error")
                        End Try
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub AgreementsInventoryReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AgreementsInventoryReportToolStripMenuItem.Click
        RunAgreementInventoryReport()
    End Sub

    ''' <summary>
    ''' After confirmation, deletes only the files directly inside LogsDir, not its subfolders. A
    ''' missing folder ends the method silently. Each failure is caught per file, so the loop
    ''' finishes and the cursor is restored, and failures are listed together at the end.
    ''' </summary>
    Private Sub PurgeAllLogsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PurgeAllLogsToolStripMenuItem.Click
        If TreeView.SelectedNode Is Nothing Then Exit Sub
        If Not TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then Exit Sub

        With DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement)
            If MsgBox("Are you sure you want to delete all the files in the logs directory " & .LogsDir & "?", MsgBoxStyle.YesNo, "Confirm delete") = MsgBoxResult.Yes Then

                If Not IO.Directory.Exists(.LogsDir) Then Exit Sub
                Dim Files() As String = IO.Directory.GetFiles(.LogsDir, "*.*")
                Dim failed As New List(Of String)

                Me.Cursor = Cursors.WaitCursor
                For Each fle In Files
                    Try
                        IO.File.Delete(fle)
                    Catch ex As Exception
                        failed.Add(fle & " : " & ex.Message)
                    End Try
                Next
                Me.Cursor = Cursors.Default

                ' Count is used as a condition, so any non-zero number of failures shows the list.
                If failed.Count Then
                    Dim msg As String = "The following files failed to delete:" & vbNewLine & vbNewLine
                    For Each f In failed
                        msg &= f & vbNewLine & vbNewLine
                    Next
                    MsgBox(msg, MsgBoxStyle.Exclamation, "Some files failed to be deleted")
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Loads the group results XML and shows only groups that are not complete, because
    ''' ShowAllGroupStates is False. The tree is rebuilt before the dialog opens, so the Tag passed
    ''' in is the agreement object DoTreeView just reselected through _LastSelectedCAKey.
    ''' </summary>
    Private Sub IncompleteGroupMembersReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles IncompleteGroupMembersReportToolStripMenuItem.Click
        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            Dim selectedCA As ConnectionAgreement = DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement)
            If selectedCA.HasGroupResultData Then
                Try
                    Dim ds As New DS_JobResults
                    ' XmlReadMode.Auto lets ReadXml use a schema from the file when one is
                    ' present, or infer one when none is.
                    ds.ReadXml(selectedCA.GroupResultDataFilePath, XmlReadMode.Auto)
                    'After the incomplete members are updated I need to start over with the information
                    DoTreeView()
                    Using F As New FrmGroupStatusReport
                        F.DS = ds
                        F.ShowAllGroupStates = False
                        F.ConnectionAgreement = TreeView.SelectedNode.Tag
                        F.TSGroupResultsBindingSource.DataSource = ds
                        F.ShowDialog(Me)
                        ds.Dispose()
                    End Using
                Catch ex As Exception
                    MsgBox("Could not open the group report. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error")
                End Try
            End If

        End If
    End Sub

    ''' <summary>
    ''' Same flow as the incomplete-members report, except that ShowAllGroupStates is True, so the
    ''' dialog lists every group's state.
    ''' </summary>
    Private Sub GroupsStatusReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GroupsStatusReportToolStripMenuItem.Click
        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            Dim selectedCA As ConnectionAgreement = DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement)
            If selectedCA.HasGroupResultData Then
                Try
                    Dim ds As New DS_JobResults
                    ds.ReadXml(selectedCA.GroupResultDataFilePath, XmlReadMode.Auto)
                    'After the incomplete members are updated I need to start over with the information
                    DoTreeView()
                    Using F As New FrmGroupStatusReport
                        F.DS = ds
                        F.ShowAllGroupStates = True
                        F.ConnectionAgreement = TreeView.SelectedNode.Tag
                        F.TSGroupResultsBindingSource.DataSource = ds
                        F.ShowDialog(Me)
                        ds.Dispose()
                    End Using
                Catch ex As Exception
                    MsgBox("Could not open the group report. The error was: " & ex.Message, MsgBoxStyle.Critical, "Error")
                End Try
            End If

        End If
    End Sub

    Private Sub RunAgreementInWhatIfModeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RunAgreementInWhatIfModeToolStripMenuItem.Click
        RunAgreementInWhatIfMode()
    End Sub

    ''' <summary>
    ''' Saves IsWhatIfMode as True in the options file before starting the engine, so the engine
    ''' reads it from disk. This form sets it back to False only when the launch fails.
    ''' </summary>
    Private Sub RunAgreementInWhatIfMode()
        If Not IsLicensed() Then
            Exit Sub
        End If

        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            Try
                If IO.File.Exists(My.Application.Info.DirectoryPath & "\Ellerix.Staging.Engine.exe") Then
                    Dim options As options = options.DeSerializeFromFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).OptionsFilePath)
                    options.IsWhatIfMode = True
                    options.SerializeToFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).OptionsFilePath)
                    Dim proc As New Process
                    proc.StartInfo.FileName = My.Application.Info.DirectoryPath & "\Ellerix.Staging.Engine.exe"
                    proc.StartInfo.Arguments = """" & DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).FullPath & """"
                    proc.EnableRaisingEvents = True
                    proc.Start()
                    Workers.Add(proc)
                    AddHandler proc.Exited, AddressOf WorkerComplete
                Else
                    MsgBox("The SynchEngine.exe file is missing. Please restore this file or repair the installation", MsgBoxStyle.Critical, "Missing SynchEngine.exe")
                End If

            Catch ex As Exception
                MsgBox("Error starting the SynchEngine to execute the agreement now. The error was: " & ex.Message, MsgBoxStyle.Critical, "Cant execute now")
                Try
                    'The settings were already flipped, so reset them as back to the default.
                    Dim options As options = options.DeSerializeFromFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).OptionsFilePath)
                    options.IsWhatIfMode = False
                    options.SerializeToFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).OptionsFilePath)
                Catch ex2 As Exception
                    MsgBox("Warning, could not set the What If Mode option back to the defaults. Please edit the agreement and correct this now.", MsgBoxStyle.Critical, "Error defaulting the settings back to normal.")
                End Try
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The cleanup tool runs on its own. It is not added to Workers and has no Exited handler, so
    ''' its exit causes no refresh.
    ''' </summary>
    Private Sub ContactCleanupWizardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ContactCleanupWizardToolStripMenuItem.Click
        If Not IsLicensed() Then
            Exit Sub
        End If

        Try
            Dim proc As New Process
            proc.StartInfo.FileName = My.Application.Info.DirectoryPath & "\Ellerix.ContactCleanup.exe"
            proc.EnableRaisingEvents = True

            proc.Start()
        Catch ex As Exception
            MsgBox("Error trying to launch Contact Cleanup Tool. " & ex.Message.ToString, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the BackgroundWorker's thread. sender is that worker, so CheckForUpdates can report
    ''' back through it.
    ''' </summary>
    Private Sub BGwCheckForUpdates_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGwCheckForUpdates.DoWork
        CheckForUpdates(sender)
    End Sub

    ''' <summary>
    ''' UpdateCheckURL is resolved against the application folder. A relative setting such as
    ''' update.xml becomes a file URI under that folder, while an absolute web address is used
    ''' unchanged. A result containing a Version key is passed to the UI with the progress value 12,
    ''' which ProgressChanged matches. Every error is swallowed, so a failed check stays silent.
    ''' </summary>
    Private Sub CheckForUpdates(Bgw As System.ComponentModel.BackgroundWorker)
        Try
            Dim result As Hashtable = Ellerix.Migration.Staging.Logic.CheckForUpdates(New Uri(New Uri(My.Application.Info.DirectoryPath & "/"), My.Settings.UpdateCheckURL).AbsoluteUri)
            If Not result Is Nothing AndAlso result.ContainsKey("Version") Then
                Bgw.ReportProgress(12, result)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ProgressChanged runs on the thread that started the worker, here the UI thread, so the
    ''' dialog can be shown directly.
    ''' </summary>
    Private Sub BGwCheckForUpdates_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BGwCheckForUpdates.ProgressChanged
        If e.ProgressPercentage = 12 AndAlso (Not e.UserState Is Nothing) Then
            Dim result As Hashtable = e.UserState
            Try
                If Not result Is Nothing AndAlso result.ContainsKey("Version") AndAlso Not String.IsNullOrEmpty(FileVersion) AndAlso FileVersion.Contains("."c) AndAlso result.Item("Version").ToString.Contains("."c) Then
                    Dim v As New Version(FileVersion.Trim)
                    Dim Webv As New Version(result.Item("Version").ToString.Trim)
                    Dim DoPrompt As Boolean = False
                    If (v.CompareTo(Webv) < 0) Then
                        DoPrompt = True
                    End If
                    If DoPrompt Then
                        If result.ContainsKey("DownloadURL") AndAlso IsWebUrl(result.Item("DownloadURL").ToString) Then
                            DownloadUrl = result.Item("DownloadURL").ToString
                        End If
                        ' This check runs after the general link, so in a 64-bit process a valid
                        ' 64-bit link overrides it. A link IsWebUrl rejects leaves the earlier
                        ' value in place.
                        If is64bit AndAlso result.ContainsKey("DownloadURL64bit") AndAlso IsWebUrl(result.Item("DownloadURL64bit").ToString) Then
                            DownloadUrl = result.Item("DownloadURL64bit").ToString
                        End If

                        Dim DR As DialogResult = New UpdateDialog With {.UpdateData = result, .InstalledVersion = FileVersion}.ShowDialog(Me)
                        If DR = DialogResult.Yes Then
                            ' On Yes the download link opens through the shell, and the
                            ' application then exits.
                            Process.Start(DownloadUrl)
                            System.Windows.Forms.Application.Exit()
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Accepts only absolute http or https addresses. A relative path or a file: URI returns False,
    ''' so the download link handed to Process.Start can only be a web address.
    ''' </summary>
    Private Shared Function IsWebUrl(value As String) As Boolean
        Dim u As Uri = Nothing
        Return Uri.TryCreate(value, UriKind.Absolute, u) AndAlso (u.Scheme = Uri.UriSchemeHttp OrElse u.Scheme = Uri.UriSchemeHttps)
    End Function

    ''' <summary>
    ''' The agreement view's buttons call the same methods as the context menu. Licence checks and
    ''' selection tests therefore apply to TreeView.SelectedNode, not to any separate state held by
    ''' the view.
    ''' </summary>
    Private Sub AView_EditAgreement() Handles AView.EditAgreement
        editAgreement()
    End Sub

    ''' <summary>
    ''' Same rescan-then-rebuild order as the toolbar's refresh.
    ''' </summary>
    Private Sub AView_RefreshUI() Handles AView.RefreshUI
        DoFetchAgreements()
        DoTreeView()
    End Sub

    Private Sub AView_RemoveAgreement() Handles AView.RemoveAgreement
        RemoveAgreement()
    End Sub

    Private Sub AView_RunAgreement() Handles AView.RunAgreement
        RunAgreement()
    End Sub

    Private Sub AView_RunAgreementInMergeMode() Handles AView.RunAgreementInMergeMode
        RunAgreementInMergeMode()
    End Sub

    Private Sub AView_RunAgreementInWhatIfMode() Handles AView.RunAgreementInWhatIfMode
        RunAgreementInWhatIfMode()
    End Sub

    Private Sub AView_ShowLogs() Handles AView.ShowLogs
        ShowLogs()
    End Sub

    ''' <summary>
    ''' Loads users.data and shows only stale objects. The tree is rebuilt first, so the Tag passed
    ''' in is the reselected agreement. Unlike the group reports, errors here show no message.
    ''' </summary>
    Private Sub StaleObjectReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StaleObjectReportToolStripMenuItem.Click
        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            Dim selectedCA As ConnectionAgreement = DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement)
            If IO.File.Exists(selectedCA.FullPath & "\users.data") Then
                Try
                    Dim ds As New DS_SynchObjectDataBase
                    ds.ReadXml(selectedCA.FullPath & "\users.data", XmlReadMode.Auto)
                    'After the database is updated I need to start over with the information
                    DoTreeView()
                    Using F As New FrmStaleAccounts
                        F.Ds = ds
                        F.Mode = FrmStaleAccounts.ReportMode.StaleObjects
                        F.ConnectionAgreement = TreeView.SelectedNode.Tag
                        F.TsSynchDatabaseBindingSource.DataSource = ds
                        F.ShowDialog(Me)
                        ds.Dispose()
                    End Using
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the stale report, except that AllObjects mode lists every object in users.data.
    ''' </summary>
    Private Sub CompleteObjectsReportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CompleteObjectsReportToolStripMenuItem.Click
        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            Dim selectedCA As ConnectionAgreement = DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement)
            If IO.File.Exists(selectedCA.FullPath & "\users.data") Then
                Try
                    Dim ds As New DS_SynchObjectDataBase
                    ds.ReadXml(selectedCA.FullPath & "\users.data", XmlReadMode.Auto)
                    'After the database is updated I need to start over with the information
                    DoTreeView()
                    Using F As New FrmStaleAccounts
                        F.Ds = ds
                        F.Mode = FrmStaleAccounts.ReportMode.AllObjects
                        F.ConnectionAgreement = TreeView.SelectedNode.Tag
                        F.TsSynchDatabaseBindingSource.DataSource = ds
                        F.ShowDialog(Me)
                        ds.Dispose()
                    End Using
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    Private Sub ADGuidLookupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ADGuidLookupToolStripMenuItem.Click
        If Not IsLicensed() Then
            Exit Sub
        End If

        Try
            Dim Proc As New Process
            Dim StartInfo As New ProcessStartInfo
            ' Runs the tool through cmd /K, so the console window stays open after the tool
            ' finishes and its output remains readable. The tool path is quoted in case the
            ' install folder contains spaces.
            StartInfo.Arguments = "/K " & """" & My.Application.Info.DirectoryPath & "\GetADGUID.exe" & """"
            StartInfo.FileName = "cmd.exe"
            Proc.StartInfo = StartInfo
            Proc.Start()
        Catch ex As Exception
            MsgBox("Error trying to launch GetADGUID Tool. " & ex.Message.ToString, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    Private Sub NotificationiToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NotificationiToolStripMenuItem.Click
        Using R As New FrmNotification
            R.ShowDialog(Me)
        End Using
    End Sub

    Private Sub ToolStripHelpButton_Click(sender As Object, e As EventArgs) Handles ToolStripHelpButton.Click
        Try
            ' Opens the online documentation through the shell's default handler. If that fails,
            ' the user is shown the address instead.
            Diagnostics.Process.Start("http://download.vendor.example/docs/collaborationsuite.pdf")
        Catch ex As Exception
            MsgBox("Sorry, help is not available at this time. Visit http://download.vendor.example/docs/collaborationsuite.pdf for help.")
        End Try
    End Sub

    ''' <summary>
    ''' The direction comes from the item's text, which mnyConnectAgreements_Opening set from the
    ''' agreement's current state, so a click always flips the stored value. After saving, the
    ''' rescan makes the agreement and the next menu text reflect the file.
    ''' </summary>
    Private Sub TsUsnTracking_Click(sender As Object, e As EventArgs) Handles TsUsnTracking.Click
        If Not TreeView.SelectedNode Is Nothing AndAlso TypeOf (TreeView.SelectedNode.Tag) Is ConnectionAgreement Then
            Try
                Dim options As options = options.DeSerializeFromFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).OptionsFilePath)
                If TsUsnTracking.Text = "Disable USN tracking" Then
                    options.UseUSNBasedObjectTracking = False
                Else
                    options.UseUSNBasedObjectTracking = True
                End If
                options.SerializeToFile(DirectCast(TreeView.SelectedNode.Tag, ConnectionAgreement).OptionsFilePath)
                DoFetchAgreements()
                DoTreeView()
            Catch ex As Exception
                MsgBox("Warning, could not set the UseUSNBasedObjectTracking option. Please edit the agreement and correct this now.", MsgBoxStyle.Critical, "Error settings UseUSNBasedObjectTracking.")
            End Try
        End If
    End Sub
End Class
