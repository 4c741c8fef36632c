' Provides a control for browsing an Active Directory tree over LDAP and picking objects from it.
' InitializeBrowser builds a root node, reads the domain name from RootDSE and loads the first
' level through ADHelper.GetChildEntries. Container nodes get a placeholder child so the tree
' shows an expander, and expanding such a node swaps the placeholder for real children. Selecting
' nodes collects the chosen objects into MultiSelection and queries each unfilled user for its
' full attributes. When more than 50 nodes are selected, that work runs on a BackgroundWorker
' while the tree is frozen, and selections made meanwhile are held in _pendingSelection and
' replayed afterwards.
Imports System.DirectoryServices
Imports ADHelper
Imports Infragistics.Win.UltraWinTree

Public Class AdBrowser
    Private imageList1 As System.Windows.Forms.ImageList

    ''' <summary>
    ''' Raised once a selection has been processed: synchronously in AfterSelect, or in
    ''' RunWorkerCompleted after a background fill.
    ''' </summary>
    Public Event SelectionMade()
    ''' <summary>
    ''' Together with startingworkasycn, brackets a background fill of more than 50 selected nodes.
    ''' </summary>
    Public Event completedWorkAsync()
    Public Event startingworkasycn()
    ''' <summary>
    ''' Carries "Inspecting selections.." when a background fill starts, and an empty string after
    ''' each batch of child nodes is loaded.
    ''' </summary>
    Public Event StatusMessage(ByVal Message As String)
    Public Event TreeViewDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Node icons keyed by the strings that LoadImages adds, which AddTreeNodes and
    ''' InitializeBrowser look up.
    ''' </summary>
    Private Images As Hashtable
    Private _Authpackage As ADBrowserAuthPackage

    ''' <summary>
    ''' After DoFill this holds the last iObject found in the selection, or a synthesized "TOP"
    ''' object when only the top node is selected.
    ''' </summary>
    Private _SelectedObject As ADHelper.iObject = Nothing
    ''' <summary>
    ''' Replaced by the tree's NewSelections on every AfterSelect, and then read by DoFill, possibly
    ''' on the worker thread.
    ''' </summary>
    Public oSelectedNodesCollection As Infragistics.Win.UltraWinTree.SelectedNodesCollection
    ''' <summary>
    ''' Rebuilt on each selection; holds filled users and objects of any other class, so a user
    ''' whose fill failed (HasFilled still False) is left out.
    ''' </summary>
    Public MultiSelection As ArrayList
    ''' <summary>
    ''' Zero is not a member, but SetAllowedObjects treats 0 as "all object classes".
    ''' </summary>
    Public Enum AllowedObjectTypes
        OnlyOUs = 1
        OnlyMailEnabledUsers = 2
        OnlyGroups = 3
        OnlyComputers = 4
        OnlyPublicFolders = 5
        OnlyContacts = 6
        OnlyAllUsers = 7
    End Enum
    ''' <summary>
    ''' Closed and replaced on every selection.
    ''' </summary>
    Private _selectedDirectoryObject As DirectoryEntry
    ''' <summary>
    ''' The selection type set in the designer, captured in the constructor and restored unless
    ''' multi-select mail-enabled mode is requested.
    ''' </summary>
    Private _designSelectionType As Infragistics.Win.UltraWinTree.SelectType
    ''' <summary>
    ''' Only the latest selection made while the worker is busy is kept; earlier ones are
    ''' overwritten.
    ''' </summary>
    Private _pendingSelection As Infragistics.Win.UltraWinTree.SelectEventArgs

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        _designSelectionType = treeview2.Override.SelectionType
        ' SetupControl recreates these same collections, so each InitializeBrowser call starts
        ' from empty state.
        Images = New Hashtable
        oSelectedNodesCollection = New Infragistics.Win.UltraWinTree.SelectedNodesCollection
        alAllowedObjectClasses = New ArrayList
        alExceptions = New ArrayList

        'CREATE A DUMMY BUT INVISIBLE NODE FOR FILING
        DummyNode = New UltraTreeNode
        ' AfterExpand compares a child's tag with this fixed marker to tell a placeholder from a
        ' real child.
        DummyNode.Tag = "6b68d5f9-cc41-4089-9fd2-35c02a68c33b"

    End Sub


    Private Function GetDomainName(ByVal Path As String, Optional AuthPackage As ADBrowserAuthPackage = Nothing) As String
        Dim FullDomainName As String = String.Empty

        Try

            Dim de As DirectoryEntry
            If Not AuthPackage Is Nothing Then
                If Path.StartsWith("LDAP://") = True Then
                    Path = Path & ":" & AuthPackage.Port.ToString & "/RootDse"
                Else
                    Path = "LDAP://" & Path & ":" & AuthPackage.Port.ToString & "/RootDse"
                End If
                de = New DirectoryEntry(Path, AuthPackage.Domain & "\" & AuthPackage.UserName, AuthPackage.Password)
            Else
                If Path.StartsWith("LDAP://") = True Then
                    Path = Path & "/RootDse"
                Else
                    Path = "LDAP://" & Path & "/RootDse"
                End If
                de = New DirectoryEntry(Path)
            End If
            FullDomainName = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(de, "defaultNamingContext", vbCr)
            de.Close()
        Catch ex As Exception
        End Try
        Return FullDomainName
    End Function

#End Region
    ''' <summary>
    ''' Recreated on each AddTreeNodes call, so Children only ever holds the result of the latest
    ''' GetChildEntries.
    ''' </summary>
    Private adh As ADHelper
    Private alAllowedObjectClasses As ArrayList
    Private alExceptions As ArrayList
    Private DummyNode As UltraTreeNode

    ''' <summary>
    ''' Kept so that lazy loading in AfterExpand queries with the same mode that InitializeBrowser
    ''' used.
    ''' </summary>
    Private Mode As AllowedObjectTypes

    ''' <summary>
    ''' Resets all per-session state so the browser can be initialized again. It must run before
    ''' AddTreeNodes, because that needs the images, allowed classes and exception list.
    ''' </summary>
    Private Sub SetupControl(ByVal Authpackage As ADBrowserAuthPackage, ByVal AllowedObjects As AllowedObjectTypes)
        ' A fresh Hashtable is needed before LoadImages, because Hashtable.Add throws on keys that
        ' already exist.
        Images = New Hashtable
        oSelectedNodesCollection = New Infragistics.Win.UltraWinTree.SelectedNodesCollection
        alAllowedObjectClasses = New ArrayList
        alExceptions = New ArrayList
        treeview2.Nodes.Clear()
        Mode = AllowedObjects
        LoadImages()


        _Authpackage = Authpackage
        SetAllowedObjects(AllowedObjects)
        ' Relative names passed to every GetChildEntries call together with the allowed classes.
        With alExceptions
            .Add("OU=Domain Controllers")
            .Add("CN=Computers")
            .Add("CN=Microsoft Exchange Security Groups")
            .Add("CN=Microsoft Exchange System Objects")
            .Add("CN=ForeignSecurityPrincipals")
            .Add("CN=Infrastructure")
            .Add("CN=LostAndFound")
            .Add("CN=NTDS Quotas")
            .Add("CN=System")
            .Add("CN=Program Data")
        End With
    End Sub

    ''' <summary>
    ''' Roots the tree at the server in the auth package. With no package the tag stays empty and
    ''' the root text stays "Root".
    ''' </summary>
    Public Sub InitializeBrowser(ByVal Authpackage As ADBrowserAuthPackage, ByVal AllowedObjects As AllowedObjectTypes, ByVal allowMultiSelection As Boolean)
        SetupControl(Authpackage, AllowedObjects)
        'INITIALIZE

        Dim RootNode As New UltraTreeNode("ROOT", "Root")
        If Not Authpackage Is Nothing Then
            RootNode.Tag = "LDAP://" & Authpackage.ServerName
        Else
            RootNode.Tag = String.Empty
        End If

        RootNode.LeftImages.Add(Me.Images("DOMAIN"))
        Dim DomainName As String = If(Authpackage Is Nothing, String.Empty, GetDomainName("LDAP://" & Authpackage.ServerName, Authpackage))
        If DomainName <> "" Then RootNode.Text = DomainName
        treeview2.Nodes.Add(RootNode)
        ' The root has no children yet, so AfterExpand's placeholder check does not match and no
        ' extra load happens.
        treeview2.Nodes(0).Expanded = True
        Try
            AddTreeNodes(RootNode, alAllowedObjectClasses, Authpackage, False, alExceptions, AllowedObjects)
        Catch ex As Exception
            ' Uses the inner exception's text when there is one, otherwise the exception's own
            ' text.
            Throw New Exception("An error occurred: " & If(ex.InnerException, ex).ToString)
        End Try

        ' Extended (multi-node) selection only applies to mail-enabled users with multi-select on;
        ' every other case restores the designer setting.
        If AllowedObjects = AllowedObjectTypes.OnlyMailEnabledUsers And allowMultiSelection Then
            treeview2.Override.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Extended
        Else
            treeview2.Override.SelectionType = _designSelectionType
        End If
        DoDummyNode(RootNode)
    End Sub


    Private Sub DoDummyNode(ByVal parentNode As UltraTreeNode)

    End Sub


    ''' <summary>
    ''' Roots the tree at a given path. A null path or package, or a path that cannot be bound,
    ''' raises NotSupportedException.
    ''' </summary>
    Public Sub InitializeBrowser(ByVal StartingPath As String, ByVal Authpackage As ADBrowserAuthPackage, _
        ByVal AllowedObjects As AllowedObjectTypes, ByVal allowMultiSelection As Boolean)
        If StartingPath Is Nothing OrElse Authpackage Is Nothing Then Throw New NotSupportedException

        SetupControl(Authpackage, AllowedObjects)


        Dim RootNode As New UltraTreeNode("ROOT", "Root")
        If IsDirectoryEntryValid(StartingPath, Authpackage) = True Then
            RootNode.Tag = StartingPath
            RootNode.LeftImages.Add(Me.Images("DOMAIN"))
            Dim DomainName As String = GetDomainName("LDAP://" & Authpackage.ServerName, Authpackage)
            If DomainName <> "" Then RootNode.Text = DomainName
            treeview2.Nodes.Add(RootNode)
            AddTreeNodes(RootNode, alAllowedObjectClasses, Authpackage, False, alExceptions, AllowedObjects)
            ' Expanding after the children are added is harmless: the root has real children, not
            ' a lone placeholder, so AfterExpand does not reload.
            treeview2.Nodes(0).Expanded = True

            If AllowedObjects = AllowedObjectTypes.OnlyMailEnabledUsers And allowMultiSelection Then
                treeview2.Override.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Extended
            Else
                treeview2.Override.SelectionType = _designSelectionType
            End If

            DoDummyNode(RootNode)
        Else
            Throw New NotSupportedException
        End If
    End Sub

    ''' <summary>
    ''' Each mode keeps organizationalUnit, container and domainDNS so the user can still navigate
    ''' down to the target class. OnlyMailEnabledUsers and OnlyAllUsers share one list, and any
    ''' unlisted value leaves the list empty.
    ''' </summary>
    Private Sub SetAllowedObjects(ByVal AllowedObjects As AllowedObjectTypes)
        alAllowedObjectClasses = New ArrayList
        If AllowedObjects = 0 Then
            With alAllowedObjectClasses
                .Add("organizationalUnit")
                .Add("container")
                .Add("user")
                .Add("builtinDomain")
                .Add("domainDNS")
                .Add("computer")
                .Add("contact")
                .Add("group")
                .Add("publicFolder")
                .Add("foreignSecurityPrincipal")
            End With
            Exit Sub
        End If
        Select Case AllowedObjects
            Case AllowedObjectTypes.OnlyOUs
                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("domainDNS")
                End With
            Case AllowedObjectTypes.OnlyComputers

                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("computer")
                    .Add("domainDNS")
                End With

            Case AllowedObjectTypes.OnlyContacts
                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("contact")
                    .Add("domainDNS")
                End With

            Case AllowedObjectTypes.OnlyGroups
                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("group")
                    .Add("domainDNS")
                End With

            Case AllowedObjectTypes.OnlyPublicFolders
                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("publicFolder")
                    .Add("domainDNS")
                End With

            Case AllowedObjectTypes.OnlyMailEnabledUsers, AllowedObjectTypes.OnlyAllUsers
                With alAllowedObjectClasses
                    .Add("organizationalUnit")
                    .Add("container")
                    .Add("user")
                    .Add("builtinDomain")
                    .Add("domainDNS")
                End With


            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Reading Guid forces the entry to bind. Any failure in construction or binding yields False.
    ''' </summary>
    Private Function IsDirectoryEntryValid(ByVal Path As String, Optional Authpackage As ADBrowserAuthPackage = Nothing) As Boolean
        Dim returnValue As Boolean = False
        Try
            Dim de As DirectoryEntry
            If Authpackage IsNot Nothing Then
                de = New DirectoryEntry(Path, Authpackage.Domain & "\" & Authpackage.UserName, Authpackage.Password)
            Else
                de = New DirectoryEntry(Path)
            End If

            If de Is Nothing Then Return returnValue
            Try
                Dim s As Object = de.Guid
                de.Close()
                returnValue = True
            Catch ex As Exception
                Return returnValue
            End Try
        Catch ex As Exception
            Return returnValue
        End Try
        Return returnValue
    End Function
    ReadOnly Property SelectedObject() As ADHelper.iObject
        Get
            Return _SelectedObject
        End Get
    End Property

    ReadOnly Property SelectedDirectoryObject As DirectoryEntry
        Get
            Return _selectedDirectoryObject
        End Get
    End Property
    ''' <summary>
    ''' Queries the children of a node through ADHelper and attaches one tree node per child, each
    ''' tagged with its iObject. The node key is used as the query path when it is an LDAP path;
    ''' otherwise the tag is used, as for the root, whose key is "ROOT".
    ''' </summary>
    Private Sub AddTreeNodes(ByVal node As UltraTreeNode, ByVal AllowedObject As ArrayList, _
        ByVal AuthPackage As ADBrowserAuthPackage, ByVal showSystemObjects As Boolean, ByVal alexceptions As ArrayList, ByVal mode As AllowedObjectTypes)
        ' Wait cursor and BeginUpdate are undone in the catch below before rethrowing, so a failed
        ' query does not leave the tree frozen.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        treeview2.BeginUpdate()
        adh = New ADHelper
        Try
            If node.Key.StartsWith("LDAP://") = True Then
                adh.GetChildEntries(node.Key, AllowedObject, AuthPackage, alexceptions, mode)
            Else
                adh.GetChildEntries(CStr(node.Tag), AllowedObject, AuthPackage, alexceptions, mode)
            End If
        Catch ex As Exception
            treeview2.EndUpdate()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Throw New Exception("Error connecting: " & If(ex.InnerException, ex).ToString, ex)
        End Try
        ' Child node keys come from the keys of the Children dictionary.
        Dim myenumerator As IDictionaryEnumerator = adh.Children.GetEnumerator()
        Dim nodes As New ArrayList


        While myenumerator.MoveNext()
            Dim child As New UltraTreeNode(CStr(myenumerator.Key))
            Dim io As ADHelper.iObject = myenumerator.Value
            ' Objects named SYSTEM, in any letter case, are never shown.
            If io.ObjectName.ToUpper.Equals("SYSTEM") Then Continue While
            child.Text = io.ObjectName
            child.Tag = myenumerator.Value
            ' Only builtinDomain, organizationalUnit and container nodes get a placeholder clone,
            ' so only they show an expander. Leaf classes never trigger a lazy load.
            Select Case io.ObjectClass
                Case "builtinDomain"
                    child.LeftImages.Add(Me.Images("CONT"))
                    child.Nodes.Add(DummyNode.Clone())
                Case "organizationalUnit"
                    child.LeftImages.Add(Me.Images("OU"))
                    child.Nodes.Add(DummyNode.Clone())
                Case "container"
                    child.LeftImages.Add(Me.Images("CONT"))
                    child.Nodes.Add(DummyNode.Clone())
                Case "user"
                    child.LeftImages.Add(Me.Images("USER"))
                Case "contact"
                    child.LeftImages.Add(Me.Images("CONTACT"))
                Case "group"
                    child.LeftImages.Add(Me.Images("GROUP"))
                Case "computer"
                    child.LeftImages.Add(Me.Images("COMPUTER"))
                Case "publicFolder"
                    child.LeftImages.Add(Me.Images("CONT"))
                Case "foreignSecurityPrincipal"
                    child.LeftImages.Add(Me.Images("FOREIGNSECURITY"))
            End Select
            nodes.Add(child)

        End While
        Try
            If nodes.Count <> 0 Then
                ' All children are added in one AddRange call; any error while adding is
                ' swallowed.
                Dim n As UltraTreeNode() = nodes.ToArray(GetType(UltraTreeNode))
                node.Nodes.AddRange(n)
            End If
        Catch ex As Exception

        End Try

        ' Restores the UI and clears the status text.
        treeview2.EndUpdate()
        RaiseEvent StatusMessage(String.Empty)
        PB.Visible = False
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Lazy loading: loads a node's children only when its sole child is the placeholder. For
    ''' example, a new OU holding one marker child is cleared and filled, and a later re-expand
    ''' finds real children and skips the query.
    ''' </summary>
    Private Sub treeview2_AfterExpand(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles treeview2.AfterExpand

        If e.TreeNode.Nodes.Count = 1 AndAlso e.TreeNode.Nodes(0).Tag.ToString = DummyNode.Tag Then
            e.TreeNode.Nodes.Clear()
            AddTreeNodes(e.TreeNode, alAllowedObjectClasses, _Authpackage, False, alExceptions, Mode)

        End If

    End Sub

    Private Sub treeview2_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles treeview2.AfterSelect
        ' While the worker is filling, the new selection is stored and handled in
        ' RunWorkerCompleted.
        If BwAddNodes.IsBusy Then
            _pendingSelection = e
            Exit Sub
        End If
        _SelectedObject = Nothing
        If Not Me._selectedDirectoryObject Is Nothing Then
            Try
                _selectedDirectoryObject.Close()
            Catch ex As Exception

            End Try
            _selectedDirectoryObject = Nothing
        End If
        'add selection to array
        MultiSelection = New ArrayList
        oSelectedNodesCollection = e.NewSelections
        ' Above 50 selected nodes the fill moves to the worker: 51 nodes go to the background,
        ' while 50 are filled synchronously.
        If oSelectedNodesCollection.Count > 50 Then
            RaiseEvent startingworkasycn()
            ' The tree stays frozen until RunWorkerCompleted calls EndUpdate.
            treeview2.BeginUpdate()
            PB.Visible = True

            ' The busy animation is looked for first in the startup folder, then in the folder
            ' named by the TS_INST variable; if neither file exists, none plays.
            If System.IO.File.Exists(Application.StartupPath & "\MMMBusy.avi") = True Then
                srcani.FileName = Application.StartupPath & "\mmmbusy.avi"
                srcani.Visible = True
                srcani.Play()
            ElseIf System.IO.File.Exists(Environment.GetEnvironmentVariable("TS_INST") & "\MMMBusy.avi") = True Then
                srcani.FileName = Environment.GetEnvironmentVariable("TS_INST") & "\mmmbusy.avi"
                srcani.Visible = True
                srcani.Play()
            End If


            RaiseEvent StatusMessage("Inspecting selections..")
            ' ReportProgress passes the loop index, so the bar counts nodes rather than percent:
            ' 120 selected nodes give a maximum of 120.
            PB.Maximum = oSelectedNodesCollection.Count
            BwAddNodes.RunWorkerAsync()
        Else

            DoFill()
            'ADD parent of selection
            If e.NewSelections.Count = 1 AndAlso e.NewSelections(0) Is Me.treeview2.TopNode Then

                _SelectedObject = New ADHelper.iObject
                With _SelectedObject
                    .DN = e.NewSelections(0).Text
                    .ObjectPath = CType(e.NewSelections(0).Tag, String)
                    .DisplayName = .DN
                    .ObjectClass = "TOP"
                    .ObjectName = .DN

                End With
            End If
            RaiseEvent SelectionMade()
        End If
        ' Unless the worker is filling the selection, opens an entry for the current selection with
        ' the stored credentials and authentication type. Any failure is ignored and raises no event.
        Try
            If Not BwAddNodes.IsBusy Then _selectedDirectoryObject = New DirectoryEntry(_SelectedObject.ObjectPath, _Authpackage.Domain & "\" & _Authpackage.UserName, _Authpackage.Password, _Authpackage.authenticationType)

        Catch ex As Exception

        End Try




    End Sub

    ''' <summary>
    ''' Walks the selection and skips nodes whose tag is not an iObject. Unfilled users are queried
    ''' once, since HasFilled prevents a repeat query on later selections. Example: root, unfilled
    ''' user and group selected gives one query and two entries in MultiSelection.
    ''' </summary>
    Private Sub DoFill(Optional ByVal worker As System.ComponentModel.BackgroundWorker = Nothing, Optional ByVal e As System.ComponentModel.DoWorkEventArgs = Nothing)
        Try
            For i As Integer = 0 To oSelectedNodesCollection.Count - 1

                If TypeOf oSelectedNodesCollection(i).Tag Is ADHelper.iObject Then
                    _SelectedObject = CType(oSelectedNodesCollection(i).Tag, ADHelper.iObject)
                    If _SelectedObject.HasFilled = False AndAlso _SelectedObject.ObjectClass = "user" Then 'do full ad query
                        FillSelection(_SelectedObject)
                        ' Progress is reported only for nodes that were actually queried.
                        If worker IsNot Nothing Then worker.ReportProgress(i)
                    End If
                    If _SelectedObject.HasFilled = True OrElse Not _SelectedObject.ObjectClass = "user" Then MultiSelection.Add(_SelectedObject)
                End If

            Next
        Catch ex As Exception
            ' On the worker path BackgroundWorker captures the rethrown exception into the
            ' completion arguments.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Copies directory attributes onto the iObject. If the entry cannot be fetched it returns
    ''' early with HasFilled still False, and DoFill then leaves the user out of MultiSelection.
    ''' </summary>
    Private Sub FillSelection(ByVal IO As ADHelper.iObject)
        Dim myad As DirectoryEntry = Nothing

        If IO.ObjectClass = "user" Then

            myad = Ellerix.Migration.Staging.LDAP.Common.GetAdObject(IO.ObjectPath, Me._Authpackage.Domain, _
                                                        Me._Authpackage.UserName, Me._Authpackage.Password, False, False, Nothing)

            If myad Is Nothing Then Exit Sub

            IO.FirstName = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "givenName", vbCr)
            IO.LastName = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "sn", vbCr)
            IO.Office = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "physicalDeliveryOfficeName", vbCr)
            IO.Description = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "description", vbCr)
            IO.WebPage = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "wWWHomePage", vbCr)
            IO.Street = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "streetAddress", vbCr)
            IO.POBox = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "postOfficeBox", vbCr)
            IO.City = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "l", vbCr)
            IO.State = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "st", vbCr)
            IO.ZipCode = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "postalCode", vbCr)
            IO.Country = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "co", vbCr)
            IO.UserAccountControl = CInt(Ellerix.Migration.Staging.LDAP.Common.GetProp(myad, "userAccountControl", False))
            IO.DN = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "distinguishedName", vbCr)
            IO.Department = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "department", vbCr)
            IO.SamAccountName = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "sAMAccountName", vbCr)
            IO.SourceMailboxDN = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "homeMDB", vbCr)
            IO.LegacyExchangeDN = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "legacyExchangeDN", vbCr)
            Dim arrPA As String() = Nothing
            ' Values are split on carriage return. An entry starting with "SMTP" in capitals
            ' becomes PrimarySMTP because the comparison is ordinal; lowercase "smtp" entries are
            ' only added to EmailAddresses, and the last capital match wins.
            Dim proxyAddys As String = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "proxyAddresses", vbCr)
            If Not proxyAddys Is Nothing AndAlso Not proxyAddys = "" Then
                arrPA = proxyAddys.Split(Chr(13))
                For Each addy As String In arrPA
                    Try


                        If Not addy = String.Empty Then
                            IO.EmailAddresses.Add(addy)
                            If addy.StartsWith("SMTP", StringComparison.Ordinal) = True Then IO.PrimarySMTP = addy
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If

        End If
        ' Reset first, then set True whenever publicDelegates has a value, whether that value is a
        ' single string or an array of strings.
        IO.HasDelegates = False
        Dim o As Object = Ellerix.Migration.Staging.LDAP.Common.GetProp(myad, "publicDelegates", False)
        If Not o Is Nothing Then
            Try
                IO.HasDelegates = True
                If IO.Delegates Is Nothing Then IO.Delegates = New ArrayList
                If TypeOf o Is String Then
                    IO.Delegates.Add(o)
                ElseIf TypeOf o Is Array Then

                    For Each str As String In CType(o, IEnumerable)

                        IO.Delegates.Add(str)
                    Next


                End If
            Catch ex As Exception

            End Try
        End If
        IO.Manager = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "manager", vbCr)
        IO.HomeServer = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(myad, "msExchHomeServerName", vbCr)
        ' Marks the object so DoFill will not query it again.
        IO.HasFilled = True
        If Not myad Is Nothing Then
            Try
                myad.Close()
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' The keys here must match the lookups in AddTreeNodes; publicFolder and builtinDomain reuse
    ''' the CONT icon.
    ''' </summary>
    Private Sub LoadImages()
        Dim contact As System.Drawing.Bitmap = My.Resources.contact
        Dim cont As System.Drawing.Bitmap = My.Resources.cont
        Dim comp As System.Drawing.Bitmap = My.Resources.computer
        Dim group As System.Drawing.Bitmap = My.Resources.group
        Dim user As System.Drawing.Bitmap = My.Resources.user
        Dim ou As System.Drawing.Bitmap = My.Resources.OU
        Dim dom As System.Drawing.Bitmap = My.Resources.domain
        Dim fsp As System.Drawing.Bitmap = My.Resources.FOREIGNSECURITY

        With Images
            .Add("COMPUTER", comp)
            .Add("CONT", cont)
            .Add("CONTACT", contact)
            .Add("GROUP", group)
            .Add("USER", user)
            .Add("OU", ou)
            .Add("DOMAIN", dom)
            .Add("FOREIGNSECURITY", fsp)
        End With

    End Sub

    ''' <summary>
    ''' Runs DoFill on the worker thread and passes the worker so progress can be reported.
    ''' </summary>
    Private Sub BwAddNodes_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BwAddNodes.DoWork
        DoFill(CType(sender, System.ComponentModel.BackgroundWorker), e)
    End Sub


    ''' <summary>
    ''' Runs on the UI thread; an out-of-range value assignment throws and is ignored.
    ''' </summary>
    Private Sub BwAddNodes_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BwAddNodes.ProgressChanged
        Try


            If Not e Is Nothing Then
                PB.Value = e.ProgressPercentage
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' completedWorkAsync is raised before the UI is restored. SelectionMade comes after that, once
    ''' MultiSelection holds every filled object.
    ''' </summary>
    Private Sub BwAddNodes_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BwAddNodes.RunWorkerCompleted
        RaiseEvent completedWorkAsync()
        srcani.Visible = False
        srcani.Stop()
        treeview2.EndUpdate()
        PB.Visible = False
        RaiseEvent SelectionMade()
        ' Clearing the field before replaying lets the replayed selection start a new fill, and be
        ' deferred again, if it also exceeds 50 nodes.
        If _pendingSelection IsNot Nothing Then
            Dim pending As Infragistics.Win.UltraWinTree.SelectEventArgs = _pendingSelection
            _pendingSelection = Nothing
            treeview2_AfterSelect(treeview2, pending)
        End If

    End Sub

    ''' <summary>
    ''' Forwarded only when at least one node is selected.
    ''' </summary>
    Private Sub treeview2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles treeview2.DoubleClick
        If treeview2.SelectedNodes.Count = 0 Then Exit Sub
        RaiseEvent TreeViewDoubleClick(sender, e)
    End Sub

End Class
