' Lets the user pick a mail store from a tree of organisation, server, storage group and store,
' loading each level only when its node is first expanded. InitializeBrowser builds the
' organisation and server levels, filters servers by target version, and saves the domain
' controller, port and credentials that BeforeExpand later reuses, so it must run before any
' expansion can load data. Expandable nodes get a placeholder child tagged with DummyNodeKey, and
' BeforeExpand swaps that placeholder for storage groups or stores. AfterSelect records the chosen
' store, group and server and enables CmdSelect. CmdSelect warns about a send/receive limit before
' raising SelectionMade.
Imports System.DirectoryServices
Imports Ellerix.Migration.Staging
Imports System.ComponentModel
Imports UI.Helper
Imports UI.Helper.CEM
Imports Infragistics.Win.UltraWinTree

Public Class EllerixADStorageGroupBrowser

#Region " Events Exposed "
    Public Event SelectionMade()
    Public Event UserCanceled()
#End Region

#Region " Private Members "
    ''' <summary>
    ''' Updated by AfterSelect, which sets it to the server's ServerName, and by BeforeExpand, which
    ''' sets it to the expanded node's text, including any version suffix, for example "SRV1
    ''' (Version 8.3)".
    ''' </summary>
    Dim oSelectedServer As String = String.Empty
    Dim oSelectedGroup As String = String.Empty
    Dim oSelectedStore As String = String.Empty
    ''' <summary>
    ''' Set only through SelectedMailboxStore, which keeps the previous store when given Nothing.
    ''' </summary>
    Private _selectedMailboxStore As EXStore
    Private Selection As EXStore
    Dim pDomainController As String = String.Empty
    ''' <summary>
    ''' 389 is the standard LDAP port; InitializeBrowser overwrites this with the port it is given
    ''' once the organisation lookup succeeds.
    ''' </summary>
    Dim pLdapPort As Integer = 389
    Dim pDomain As String = String.Empty
    Dim pUsername As String = String.Empty
    Dim pPassword As String = String.Empty
    ''' <summary>
    ''' Filled by AfterSelect from the selected store's grandparent node; it keeps its old value if
    ''' that node is not a server.
    ''' </summary>
    Dim _ExServerInfo As EXServerInfo = Nothing
#End Region

#Region " Properties "
    Public ReadOnly Property ExServerInfo As EXServerInfo
        Get
            Return _ExServerInfo
        End Get
    End Property

    Public Property SelectedServer() As String
        Get
            Return oSelectedServer
        End Get
        Set(ByVal value As String)
            oSelectedServer = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning a store also sets SelectedStore to the store's Name, replacing any display text
    ''' that BeforeExpand left there.
    ''' </summary>
    Public Property SelectedMailboxStore() As EXStore
        Get
            Return _selectedMailboxStore
        End Get
        Set(ByVal value As EXStore)
            If value IsNot Nothing Then
                _selectedMailboxStore = value
                Selection = value
                Me.oSelectedStore = value.Name
            End If
        End Set
    End Property

    Public Property SelectedGroup() As String
        Get
            Return oSelectedGroup
        End Get
        Set(ByVal value As String)
            oSelectedGroup = value
        End Set
    End Property

    Public Property SelectedStore() As String
        Get
            Return oSelectedStore
        End Get
        Set(ByVal value As String)
            oSelectedStore = value
        End Set
    End Property

    ''' <summary>
    ''' Template for the placeholder child that gives unloaded nodes an expansion indicator;
    ''' InitializeBrowser stamps its Tag with DummyNodeKey, and BeforeExpand detects the placeholder
    ''' by comparing its first child's Tag with this key.
    ''' </summary>
    Private DummyNode As New UltraTreeNode
    Private Const DummyNodeKey As String = "10a55507-d775-4978-b3f0-4856761ef745"
#End Region

    Sub New()
        Me.InitializeComponent()
    End Sub


    ''' <summary>
    ''' Fills the tree with the organisation and its servers, showing only those matching
    ''' TargetVersion ("2000", "2003", "2007", "2010", "2013", "2016" or "2019"). The directory lookups use the
    ''' given domain controller, port and optional credentials.
    ''' </summary>
    Public Sub InitializeBrowser(ByVal domainController As String, ByVal TargetVersion As String, _
    Optional ByVal ldapPort As Integer = 389, Optional ByVal domain As String = "", _
    Optional ByVal userName As String = "", Optional ByVal password As String = "")
        ' BeginUpdate and the wait cursor are undone on every exit path: the early return, the
        ' Catch and the normal end.
        Me.TvSGMS.BeginUpdate()
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Only Nothing is caught here; an empty string still goes on to the lookup.
            If domainController Is Nothing Then
                Me.TvSGMS.EndUpdate()
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            DummyNode.Tag = DummyNodeKey
            'retrieve exchange server information
            Dim OrgInfo As EXOrgInfo = GetExchangeOrgInfoFromForest(domainController, ldapPort, domain, userName, password)
            ' When the lookup returns Nothing, the tree and the saved connection settings are left
            ' exactly as they were.
            If Not IsNothing(OrgInfo) Then
                Me.TvSGMS.Nodes.Clear()
                ' Saved so that BeforeExpand can query storage groups and stores against the same
                ' directory later.
                pDomainController = domainController
                pLdapPort = ldapPort
                pDomain = domain
                pUsername = userName
                pPassword = password
                Dim n As New UltraTreeNode
                ' For example, an organisation "OrgA" with version string "2010" appears as "OrgA
                ' (2010)".
                n.Text = OrgInfo.Name & " (" & OrgInfo.ExchangeVersionString & ")"
                n.Tag = OrgInfo
                n.LeftImages.Add(1)
                Me.TvSGMS.Nodes.Add(n)
                Dim Servers As List(Of EXServerInfo) = GetExchangeServers(OrgInfo, domainController, ldapPort, domain, userName, password)
                If Servers IsNot Nothing Then
                    For Each server As EXServerInfo In Servers
                        Dim xn As New UltraTreeNode
                        ' Nodes was cleared and only the organisation node added, so TopNode is
                        ' that node and each server becomes its child.
                        Me.TvSGMS.TopNode.Nodes.Add(xn)
                        xn.LeftImages.Add(2)
                        ' CheckOnExpand shows the indicator until the node is first expanded, then
                        ' keeps it only if real children were loaded.
                        xn.Override.ShowExpansionIndicator = ShowExpansionIndicator.CheckOnExpand
                        ' Servers with version information and a legacy DN but no distinguished
                        ' name are listed by name or LDAP path with no version filter and no
                        ' placeholder, so they cannot be expanded. And binds tighter than AndAlso,
                        ' so the first two tests are grouped together.
                        If Not String.IsNullOrEmpty(server.VersionInformation) And Not String.IsNullOrEmpty(server.LegacyExchangeDN) AndAlso String.IsNullOrEmpty(server.DistinguishedName) Then
                            If String.IsNullOrEmpty(server.ServerName) Then
                                xn.Text = server.LDAPPath
                                xn.Tag = server
                            Else
                                xn.Text = server.ServerName
                                xn.Tag = server
                            End If
                        ElseIf Not String.IsNullOrEmpty(server.VersionInformation) Then
                            If String.IsNullOrEmpty(server.ServerName) Then
                                xn.Text = server.LDAPPath & " (" & server.VersionInformation & ")"
                                xn.Tag = server
                                ' Matching servers get a placeholder and become expandable.
                                ' Non-matching ones are disabled and hidden. This list has no
                                ' "2016" or "2019" case, so for those targets, or any unlisted
                                ' string, a server without a name stays visible but cannot be
                                ' expanded.
                                Select Case TargetVersion
                                    Case "2010"
                                        If server.ServerIs2010 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                    Case "2000"
                                        If server.ServerIs2000 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                    Case "2003"
                                        If server.ServerIs2003 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                    Case "2007"
                                        If server.ServerIs2007 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                    Case "2013"
                                        If server.ServerIs2013 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                End Select
                            Else
                                xn.Text = String.Format("{0} ({1})", server.ServerName, server.VersionInformation)
                                xn.Tag = server
                                ' Named servers handle all seven target strings; any other value
                                ' leaves the node visible and unexpandable.
                                Select Case TargetVersion
                                    Case "2000"
                                        If server.ServerIs2000 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                    Case "2003"
                                        If server.ServerIs2003 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                    Case "2007"
                                        If server.ServerIs2007 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                    Case "2010"
                                        If server.ServerIs2010 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                    Case "2013"
                                        If server.ServerIs2013 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                    Case "2016"
                                        If server.ServerIs2016 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                    Case "2019"
                                        If server.ServerIs2019 Then
                                            xn.Nodes.Add(DummyNode.Clone)
                                        Else
                                            xn.Override.NodeAppearance.AlphaLevel = 75
                                            xn.Enabled = False
                                            xn.Visible = False
                                        End If
                                End Select
                            End If
                        End If
                    Next server
                End If
            End If
        Catch ex As Exception
            ' The tree and cursor are restored before the exception is rethrown to the caller;
            ' server nodes already added stay in the tree.
            Me.TvSGMS.EndUpdate()
            Me.Cursor = Cursors.Default
            Throw
        End Try
        Me.TvSGMS.EndUpdate()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub TvSGMS_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TvSGMS.AfterSelect
        Me.Cursor = Cursors.WaitCursor

        Me.TvSGMS.BeginUpdate()
        Try
            ' Multi-selection or an empty selection disables CmdSelect.
            If e.NewSelections.Count = 1 Then
                ' TypeName gives the runtime class name of the Tag, so only store nodes qualify. A
                ' store sits three levels down (organisation, server, group, store), so its parent
                ' holds the group and its grandparent holds the server.
                If TypeName(e.NewSelections(0).Tag) = "EXStore" Then
                    Me.CmdSelect.Enabled = True
                    ' The store is recorded before group and server are read, so it stays assigned
                    ' even if a later step throws.
                    SelectedMailboxStore = DirectCast(e.NewSelections(0).Tag, EXStore)
                    Dim oSGN As EXStorageGroup = Nothing
                    ' If the parent is not a storage group, oSGN stays Nothing; the resulting
                    ' exception is shown by the Catch, which also disables CmdSelect.
                    If TypeName(e.NewSelections(0).Parent.Tag) = "EXStorageGroup" Then
                        oSGN = DirectCast(e.NewSelections(0).Parent.Tag, EXStorageGroup)
                    End If
                    If TypeName(e.NewSelections(0).Parent.Parent.Tag) = "EXServerInfo" Then
                        _ExServerInfo = DirectCast(e.NewSelections(0).Parent.Parent.Tag, Ellerix.Migration.Staging.EXServerInfo)
                    End If
                    SelectedGroup = oSGN.StorageGroupName
                    SelectedServer = _ExServerInfo.ServerName
                Else
                    Me.CmdSelect.Enabled = False
                End If
            Else
                Me.CmdSelect.Enabled = False
            End If
        Catch ex As Exception
            Me.TvSGMS.EndUpdate()
            Me.Cursor = Cursors.Default
            Me.CmdSelect.Enabled = False
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error")
        End Try
        Me.TvSGMS.EndUpdate()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Loads children lazily: only when the first child is the placeholder, so a second expansion
    ''' of the same node finds real children and does nothing.
    ''' </summary>
    Private Sub TvSGMS_BeforeExpand(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.CancelableNodeEventArgs) Handles TvSGMS.BeforeExpand
        Me.Cursor = Cursors.WaitCursor
        Me.TvSGMS.BeginUpdate()
        Try
            If e.TreeNode.Tag IsNot Nothing Then
                Select Case TypeName(e.TreeNode.Tag)
                    Case "EXOrgInfo"
                        'Nothing to expand
                    Case "EXServerInfo"
                        SelectedServer = e.TreeNode.Text
                        ' The String type check comes first so that comparing a non-string Tag
                        ' with DummyNodeKey is never attempted.
                        If e.TreeNode.Nodes.Count <> 0 AndAlso TypeName(e.TreeNode.Nodes.Item(0).Tag) = "String" Then
                            If e.TreeNode.Nodes.Item(0).Tag = DummyNodeKey Then
                                ' The placeholder is removed before the fetch. If the fetch
                                ' throws, the node is left with no children and no placeholder, so
                                ' expanding it again will not retry.
                                e.TreeNode.Nodes.Clear()
                                Dim StorageGroups As ArrayList = _
                                GetExchangeStorageGroups(
                                DirectCast(e.TreeNode.Tag, EXServerInfo),
                                pDomainController, pLdapPort, pDomain, pUsername, pPassword,
                                e.TreeNode.Tag.ServerIs2010 Or e.TreeNode.Tag.serveris2013 Or e.TreeNode.Tag.ServerIs2016 Or e.TreeNode.Tag.ServerIs2019)
                                If Not IsNothing(StorageGroups) Then
                                    For Each oSG As EXStorageGroup In StorageGroups
                                        Dim xn As New UltraTreeNode
                                        xn.Tag = oSG
                                        xn.LeftImages.Add(0)
                                        xn.Text = oSG.StorageGroupName
                                        ' After the loop, SelectedGroup holds the name of the last
                                        ' group listed until a store selection replaces it.
                                        SelectedGroup = oSG.StorageGroupName
                                        ' Each group gets its own placeholder so that its stores
                                        ' load on first expansion.
                                        xn.Nodes.Add(DummyNode.Clone)
                                        e.TreeNode.Nodes.Add(xn)
                                    Next
                                End If
                            End If
                        End If
                    Case "EXStorageGroup"
                        If e.TreeNode.Nodes.Count <> 0 Then
                            If TypeName(e.TreeNode.Nodes.Item(0).Tag) = "String" Then
                                If e.TreeNode.Nodes.Item(0).Tag = DummyNodeKey Then
                                    e.TreeNode.Nodes.Clear()
                                    Dim Stores As List(Of EXStore) = _
                                GetExchangeStores(
                                DirectCast(e.TreeNode.Tag, EXStorageGroup),
                                pDomainController, pLdapPort, pDomain, pUsername, pPassword,
                                e.TreeNode.Parent.Tag.ServerIs2010 Or e.TreeNode.Parent.Tag.ServerIs2013 Or e.TreeNode.Parent.Tag.ServerIs2016 Or e.TreeNode.Parent.Tag.ServerIs2019)
                                    If Not IsNothing(Stores) Then
                                        For Each oStore As EXStore In Stores
                                            Dim xn As New UltraTreeNode
                                            xn.Tag = oStore
                                            xn.LeftImages.Add(4)
                                            ' Store labels, for example: offline shows
                                            ' "(Dismounted)"; a limit of 2097152 KB shows
                                            ' "(Prohibit Send And Receive Limit: 2048Mb)"; a limit
                                            ' of 0 shows "(No Prohibit Send And Receive Limit)".
                                            ' The division yields a Double, so 1536 KB gives
                                            ' "1.5Mb".
                                            If Not CBool(oStore.DatabaseOffline) Then
                                                If oStore.ProhibitSendAndReceiveLimitKB <> 0 Then
                                                    xn.Text = oStore.Name & " (Prohibit Send And Receive Limit: " & (oStore.ProhibitSendAndReceiveLimitKB / 1024).ToString & "Mb)"
                                                Else
                                                    xn.Text = oStore.Name & " (No Prohibit Send And Receive Limit)"
                                                End If
                                            Else
                                                xn.Text = oStore.Name & " (Dismounted)"
                                            End If
                                            ' SelectedStore ends as the full label of the last
                                            ' store listed, not a bare name, until a store is
                                            ' selected.
                                            SelectedStore = xn.Text
                                            e.TreeNode.Nodes.Add(xn)
                                        Next
                                    End If
                                End If
                            End If
                        End If
                End Select
            End If
        Catch ex As Exception
            ' Errors are reported but the expansion is not cancelled, so the node opens with
            ' whatever children were added before the failure.
            Me.TvSGMS.EndUpdate()
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "error")
            Me.Cursor = Cursors.Default
        End Try

        Me.TvSGMS.EndUpdate()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSelect.Click
        Try
            ' Does nothing when no store has been selected.
            If _selectedMailboxStore IsNot Nothing Then
                ' With a limit set, the user must confirm with Yes; for example, 512000 KB is
                ' reported as "500Mb". No returns without raising SelectionMade.
                If Me._selectedMailboxStore.ProhibitSendAndReceiveLimitKB <> 0 Then
                    Dim results As MsgBoxResult = MsgBox("Note: The selected mailbox store " & Me._selectedMailboxStore.Name & " has a Prohibit Send and Receive limit of " & (Me._selectedMailboxStore.ProhibitSendAndReceiveLimitKB / 1024).ToString & _
                                                         "Mb. Make sure the largest mailbox in this batch targeted to this mailbox database does not exceed this limit to prevent items being migrated from being rejected by the target server. " & _
                                                         "It's recomended that you disable these limits during the migration." & vbCrLf & vbCrLf & "Are you sure you want to continue and select this database?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, "Database limit")
                    If results = MsgBoxResult.No Then Exit Sub
                End If
                RaiseEvent SelectionMade()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Try
            ' Exceptions thrown by UserCanceled handlers are discarded.
            RaiseEvent UserCanceled()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TvSGMS_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TvSGMS.DoubleClick

        ' A double-click with any node selected takes the same path as the Select button,
        ' including the limit warning; CmdSelect is enabled only while a single store node is
        ' selected.
        If Me.TvSGMS.SelectedNodes.Count = 0 Then
            Exit Sub
        Else
            Me.CmdSelect.PerformClick()
        End If

    End Sub

End Class
