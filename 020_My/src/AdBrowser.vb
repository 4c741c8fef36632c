' Hosts a tree browser over an Active Directory hierarchy that lets callers pick directory
' objects, filtered by object class. InitializeBrowser resets state through SetupControl, builds a
' root node named after the domain's default naming context, and loads the first level through
' AddTreeNodes. AddTreeNodes asks ADHelper for children and gives container nodes a placeholder
' child, so each later expansion loads on demand. Selecting nodes fills user details from the
' directory through FillSelection: up to 50 nodes are filled synchronously and more on BwAddNodes,
' results are collected in MultiSelection, and SelectionMade is raised. The allowed-class list,
' exception list, image table and auth package are shared state, set once per initialization and
' reused by every expansion.
Imports Infragistics.Win.UltraWinTree


Public Class AdBrowser
  Private imageList1 As ImageList
  Public Event SelectionMade()
  Public Event completedWorkAsync()
  ''' <summary>
  ''' startingworkasycn and completedWorkAsync bracket the background fill started when more than 50
  ''' nodes are selected.
  ''' </summary>
  Public Event startingworkasycn()
  Public Event StatusMessage(ByVal Message As String)
  Public Event TreeViewDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
  ''' <summary>
  ''' Holds the last object walked by DoFill, or a synthetic top entry built in AfterSelect; exposed
  ''' through SelectedObject.
  ''' </summary>
  Dim _SelectedObject As ADHelper.iObject = Nothing
  ''' <summary>
  ''' Rebound on every selection change; the previous entry is closed before a new one is opened.
  ''' </summary>
  Dim _selectedDirectoryObject As System.DirectoryServices.DirectoryEntry
  ''' <summary>
  ''' Relative-name prefixes passed to ADHelper with every child lookup; filled in SetupControl.
  ''' </summary>
  Dim alExceptions As ArrayList
  ''' <summary>
  ''' Object class names requested from ADHelper; rebuilt by SetAllowedObjects for the current mode.
  ''' </summary>
  Dim alAllowedObjectClasses As ArrayList
  Private adh As ADHelper
  Private Images As Hashtable
  Private _Authpackage As ADBrowserAuthPackage
  Public oSelectedNodesCollection As Infragistics.Win.UltraWinTree.SelectedNodesCollection
  ''' <summary>
  ''' Objects collected by DoFill for the current selection; replaced with a new list on every
  ''' selection change, so callers should read it after SelectionMade.
  ''' </summary>
  Public MultiSelection As ArrayList
  ''' <summary>
  ''' Values start at 1; SetAllowedObjects also handles 0, which no member names, as the unfiltered
  ''' case.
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
  ''' DummyNode is the template for placeholder children, and Mode is reused by every lazy expansion
  ''' after initialization.
  ''' </summary>
  Private DummyNode As UltraTreeNode, Mode As AllowedObjectTypes
    ''' <summary>
    ''' Creates the collections so properties and handlers work before InitializeBrowser;
    ''' SetupControl replaces all of them again.
    ''' </summary>
    Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()
    Images = New Hashtable
    oSelectedNodesCollection = New Infragistics.Win.UltraWinTree.SelectedNodesCollection
    alAllowedObjectClasses = New ArrayList
    alExceptions = New ArrayList
    DummyNode = New UltraTreeNode
    ' The Tag is an arbitrary marker string; clones carry it, so treeview2_AfterExpand can tell
    ' placeholders from real children.
    DummyNode.Tag = "6b68d5f9-cc41-4089-9fd2-35c02a68c33b"
    ' Add any initialization after the InitializeComponent() call.

  End Sub
  Private Function GetDomainName(ByVal Path As String, Optional ByVal AuthPackage As ADBrowserAuthPackage = Nothing) As String
    Dim oRootDSE As System.DirectoryServices.DirectoryEntry
    GetDomainName = String.Empty
    Try
      If AuthPackage IsNot Nothing Then
        If Path.StartsWith("LDAP://") Then
          Path = Path & ":" & AuthPackage.Port.ToString & "/RootDse"
        Else
          Path = "LDAP://" & Path & ":" & AuthPackage.Port.ToString & "/RootDse"
        End If
        oRootDSE = New System.DirectoryServices.DirectoryEntry(Path, AuthPackage.Domain & "\" & AuthPackage.UserName, AuthPackage.Password)
      Else
        If Path.StartsWith("LDAP://") Then
          Path = Path & "/RootDse"
        Else
          Path = "LDAP://" & Path & "/RootDse"
        End If
        oRootDSE = New System.DirectoryServices.DirectoryEntry(Path)
      End If
      GetDomainName = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oRootDSE, "defaultNamingContext", vbCr)
      oRootDSE.Close()
    Catch ex As Exception

    End Try
  End Function
  ''' <summary>
  ''' Resets all per-browse state, so InitializeBrowser can be called again on the same control.
  ''' Images must be recreated before LoadImages because Hashtable.Add throws on a key that already
  ''' exists. The tree is cleared so old nodes and their placeholders disappear.
  ''' </summary>
  Private Sub SetupControl(ByVal Authpackage As ADBrowserAuthPackage, ByVal AllowedObjects As AllowedObjectTypes)
    Images = New Hashtable
    oSelectedNodesCollection = New Infragistics.Win.UltraWinTree.SelectedNodesCollection
    alAllowedObjectClasses = New ArrayList
    alExceptions = New ArrayList
    treeview2.Nodes.Clear()
    Mode = AllowedObjects
    LoadImages()
    _Authpackage = Authpackage
    SetAllowedObjects(AllowedObjects)
    ' This list is the same in every mode and travels with every AddTreeNodes call, including
    ' later expansions.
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
  ''' Browses from the server root named in the auth package. The root keeps the key ROOT and stores
  ''' its LDAP path in Tag, which AddTreeNodes reads for it. Extended multi-select is turned on only
  ''' for mail-enabled user mode when the caller asks; other modes keep the tree's default selection
  ''' type.
  ''' </summary>
  Public Sub InitializeBrowser(ByVal Authpackage As ADBrowserAuthPackage, ByVal AllowedObjects As AllowedObjectTypes, ByVal allowMultiSelection As Boolean)
    Dim displayName As String
    SetupControl(Authpackage, AllowedObjects)
    Dim RootUltraTreeNode As New UltraTreeNode("ROOT", "Root")
    If Authpackage IsNot Nothing Then
      RootUltraTreeNode.Tag = "LDAP://" & Authpackage.ServerName
    Else
      RootUltraTreeNode.Tag = String.Empty
    End If
    RootUltraTreeNode.LeftImages.Add(Images("DOMAIN"))
    displayName = GetDomainName("LDAP://" & Authpackage.ServerName, Authpackage)
    If displayName <> "" Then
      RootUltraTreeNode.Text = displayName
    End If
    treeview2.Nodes.Add(RootUltraTreeNode)
    ' Expanding before AddTreeNodes runs loads nothing in AfterExpand, because the root has no
    ' placeholder; the first level comes from the explicit call below.
    treeview2.Nodes(0).Expanded = True
    Try
      AddTreeNodes(RootUltraTreeNode, alAllowedObjectClasses, Authpackage, False, alExceptions, AllowedObjects)
    Catch ex As Exception
      ' Uses the inner exception's text when there is one, otherwise the caught exception's.
      Throw New Exception("An error occurred: " & If(ex.InnerException, ex).ToString())
    End Try
    If AllowedObjects = AllowedObjectTypes.OnlyMailEnabledUsers And allowMultiSelection Then
      treeview2.Override.SelectionType = SelectType.Extended
    End If
    DoDummyNode(RootUltraTreeNode)
  End Sub
  Private Sub DoDummyNode(ByVal parentNode As UltraTreeNode)
  End Sub
  ''' <summary>
  ''' Browses from an explicit starting LDAP path that must bind with the given credentials. A null
  ''' path, a null auth package, or a path failing IsDirectoryEntryValid raises
  ''' NotSupportedException; the last case happens after SetupControl has already cleared the tree.
  ''' </summary>
  Public Sub InitializeBrowser(ByVal StartingPath As String, ByVal Authpackage As ADBrowserAuthPackage, ByVal AllowedObjects As AllowedObjectTypes, ByVal allowMultiSelection As Boolean)
    Dim displayName As String
    If StartingPath Is Nothing OrElse Authpackage Is Nothing Then
      Throw New NotSupportedException
    End If
    SetupControl(Authpackage, AllowedObjects)
    Dim RootUltraTreeNode As New UltraTreeNode("ROOT", "Root")
    If IsDirectoryEntryValid(StartingPath, Authpackage) Then
      RootUltraTreeNode.Tag = StartingPath
      RootUltraTreeNode.LeftImages.Add(Images("DOMAIN"))
      ' Display text still comes from the server's naming context, not from StartingPath, so a
      ' subtree root shows the domain name.
      displayName = GetDomainName("LDAP://" & Authpackage.ServerName, Authpackage)
      If displayName <> "" Then
        RootUltraTreeNode.Text = displayName
      End If
      treeview2.Nodes.Add(RootUltraTreeNode)
      ' Unlike the other overload, errors reach the caller exactly as AddTreeNodes threw them.
      AddTreeNodes(RootUltraTreeNode, alAllowedObjectClasses, Authpackage, False, alExceptions, AllowedObjects)
      treeview2.Nodes(0).Expanded = True
      If AllowedObjects = AllowedObjectTypes.OnlyMailEnabledUsers And allowMultiSelection Then
        treeview2.Override.SelectionType = SelectType.Extended
      End If
      DoDummyNode(RootUltraTreeNode)
    Else
      Throw New NotSupportedException
    End If
  End Sub
  ''' <summary>
  ''' Maps a mode to the object classes requested from ADHelper. Every list keeps
  ''' organizationalUnit, container and domainDNS so the hierarchy stays navigable; the mode adds
  ''' the leaf class. OnlyMailEnabledUsers and OnlyAllUsers give identical lists, and the mode value
  ''' itself is also passed to GetChildEntries.
  ''' </summary>
  Private Sub SetAllowedObjects(ByVal AllowedObjects As AllowedObjectTypes)
    alAllowedObjectClasses = New ArrayList
    Select Case AllowedObjects
      ' Value 0, which no enum member names, requests all listed classes, the widest view.
      Case 0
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
      Case AllowedObjectTypes.OnlyMailEnabledUsers
        With alAllowedObjectClasses
          .Add("organizationalUnit")
          .Add("container")
          .Add("user")
          .Add("builtinDomain")
          .Add("domainDNS")
        End With
      Case AllowedObjectTypes.OnlyAllUsers
        With alAllowedObjectClasses
          .Add("organizationalUnit")
          .Add("container")
          .Add("user")
          .Add("builtinDomain")
          .Add("domainDNS")
        End With
    End Select
  End Sub
  ''' <summary>
  ''' DirectoryEntry binds lazily, so constructing it proves nothing. Reading Guid forces the bind
  ''' and throws if the path, server or credentials are bad. Any exception yields False; success
  ''' closes the entry and yields True.
  ''' </summary>
  Private Function IsDirectoryEntryValid(ByVal Path As String, Optional ByVal Authpackage As ADBrowserAuthPackage = Nothing) As Boolean
    Dim myDir As System.DirectoryServices.DirectoryEntry
    Dim isValidDir As Boolean = False
    Try
      If Authpackage IsNot Nothing Then
        myDir = New System.DirectoryServices.DirectoryEntry(Path, Authpackage.Domain & "\" & Authpackage.UserName, Authpackage.Password)
      Else
        myDir = New System.DirectoryServices.DirectoryEntry(Path)
      End If
      If myDir Is Nothing Then Return isValidDir
      Try
        Dim oObject As Object = myDir.Guid '<- to throw a pseudo-exception
        myDir.Close()
        isValidDir = True
      Catch ex As Exception
        Return isValidDir
      End Try
    Catch ex As Exception
      Return isValidDir
    End Try
    Return isValidDir
  End Function
  ReadOnly Property SelectedObject() As ADHelper.iObject
    Get
      SelectedObject = _SelectedObject
    End Get
  End Property
  ReadOnly Property SelectedDirectoryObject() As System.DirectoryServices.DirectoryEntry
    Get
      SelectedDirectoryObject = _selectedDirectoryObject
    End Get

  End Property
  ''' <summary>
  ''' Loads one level of children under node. A fresh ADHelper fills its Children dictionary through
  ''' GetChildEntries, and each entry becomes a node keyed by the dictionary key, with the iObject
  ''' in Tag for the selection handlers. The lookup path is the node key when that is an LDAP path;
  ''' otherwise it is the string in Tag, which is how the root (key ROOT) is resolved. Children are
  ''' added in a single AddRange between BeginUpdate and EndUpdate.
  ''' </summary>
  Private Sub AddTreeNodes(ByVal node As UltraTreeNode, ByVal AllowedObject As ArrayList, ByVal AuthPackage As ADBrowserAuthPackage, ByVal showSystemObjects As Boolean, ByVal alexceptions As ArrayList, ByVal mode As AllowedObjectTypes)
    Dim nodeIterator As Collections.IDictionaryEnumerator
    Dim oChildren As ArrayList
    Dim Child As ADHelper.iObject
    Dim CurNode As Infragistics.Win.UltraWinTree.UltraTreeNode
    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    treeview2.BeginUpdate()
    adh = New ADHelper
    Try
      If node.Key.StartsWith("LDAP://") Then
        adh.GetChildEntries(node.Key, AllowedObject, AuthPackage, alexceptions, mode)
      Else
        adh.GetChildEntries(CStr(node.Tag), AllowedObject, AuthPackage, alexceptions, mode)
      End If
    Catch ex As Exception
      ' EndUpdate and the cursor are restored before rethrowing; otherwise the tree would stay
      ' frozen with the wait cursor showing.
      treeview2.EndUpdate()
      Cursor.Current = System.Windows.Forms.Cursors.Default
      Throw New Exception("Error connecting: " & If(ex.InnerException, ex).ToString())
    End Try
    nodeIterator = adh.Children.GetEnumerator()
    oChildren = New ArrayList
    While nodeIterator.MoveNext
      CurNode = New Infragistics.Win.UltraWinTree.UltraTreeNode(CStr(nodeIterator.Key))
      Child = CType(nodeIterator.Value, ADHelper.iObject)
      ' Objects named SYSTEM, in any letter case, are dropped regardless of class.
      If Not Child.ObjectName.ToUpper.Equals("SYSTEM") Then
        CurNode.Text = Child.ObjectName
        CurNode.Tag = nodeIterator.Value
        ' Only builtinDomain, organizationalUnit and container nodes get a placeholder clone,
        ' which shows an expander and defers their lookup to treeview2_AfterExpand. Leaf classes
        ' get just an icon, and unmatched classes such as domainDNS get neither.
        Select Case Child.ObjectClass
          Case "builtinDomain"
            CurNode.LeftImages.Add(Images("CONT"))
            CurNode.Nodes.Add(DummyNode.Clone)
          Case "organizationalUnit"
            CurNode.LeftImages.Add(Images("OU"))
            CurNode.Nodes.Add(DummyNode.Clone)
          Case "container"
            CurNode.LeftImages.Add(Images("CONT"))
            CurNode.Nodes.Add(DummyNode.Clone)
          Case "user"
            CurNode.LeftImages.Add(Images("USER"))
          Case "contact"
            CurNode.LeftImages.Add(Images("CONTACT"))
          Case "group"
            CurNode.LeftImages.Add(Images("GROUP"))
          Case "computer"
            CurNode.LeftImages.Add(Images("COMPUTER"))
          Case "publicfolder"
            CurNode.LeftImages.Add(Images("CONT"))
          Case "foreignSecurityPrincipal"
            CurNode.LeftImages.Add(Images("FOREIGNSECURITY"))
          Case Else
        End Select
        oChildren.Add(CurNode)
      End If
    End While
    Try
      ' An empty result adds nothing, and any AddRange failure is ignored so that EndUpdate below
      ' still runs.
      If oChildren.Count = 0 Then
      Else
        node.Nodes.AddRange(CType(oChildren.ToArray(GetType(UltraTreeNode)), UltraTreeNode()))
      End If
    Catch ex As Exception

    End Try
    treeview2.EndUpdate()
    ' Clears the status text and hides PB after every load, including the first one.
    RaiseEvent StatusMessage(String.Empty)
    PB.Visible = False
    Cursor.Current = System.Windows.Forms.Cursors.Default
  End Sub
  ''' <summary>
  ''' Implements lazy loading. A node whose only child carries the placeholder marker has never been
  ''' loaded, so the marker is removed and the real children are fetched using the state kept from
  ''' initialization. Later expansions find real children and skip the lookup; a container whose
  ''' load returned nothing stays empty.
  ''' </summary>
  Private Sub treeview2_AfterExpand(ByVal sender As Object, ByVal e As NodeEventArgs) Handles treeview2.AfterExpand
    If e.TreeNode.Nodes.Count = 1 Then
      If e.TreeNode.Nodes(0).Tag.ToString = Me.DummyNode.Tag Then
        e.TreeNode.Nodes.Clear()
        AddTreeNodes(e.TreeNode, Me.alAllowedObjectClasses, Me._Authpackage, False, Me.alExceptions, Mode)
      End If
    End If


  End Sub
  ''' <summary>
  ''' Resets selection state, then fills the newly selected nodes. More than 50 selections go to
  ''' BwAddNodes with the tree frozen, and SelectionMade is raised later from RunWorkerCompleted.
  ''' Fifty or fewer are filled on the UI thread, and SelectionMade is raised here. For example, 51
  ''' selected users start the worker; 50 do not.
  ''' </summary>
  Private Sub treeview2_AfterSelect(ByVal sender As Object, ByVal e As SelectEventArgs) Handles treeview2.AfterSelect
    _SelectedObject = Nothing
    If _selectedDirectoryObject IsNot Nothing Then
      Try
        _selectedDirectoryObject.Close()
      Catch exc As Exception

      End Try
    End If
    MultiSelection = New ArrayList
    oSelectedNodesCollection = e.NewSelections
    If oSelectedNodesCollection.Count > 50 Then
      RaiseEvent startingworkasycn()
      Me.treeview2.BeginUpdate()
      PB.Visible = True
      ' The busy animation is looked for next to the executable first, then in the folder named by
      ' the TS_INST environment variable; if neither exists, the fill proceeds without it.
      If System.IO.File.Exists(Application.StartupPath & "\MMMBusy.avi") Then
        srcani.FileName = Application.StartupPath & "\mmmbusy.avi"
        srcani.Visible = True
        srcani.Play()
      ElseIf System.IO.File.Exists(Environment.GetEnvironmentVariable("TS_INST") & "\MMMBusy.avi") Then
        srcani.FileName = Environment.GetEnvironmentVariable("TS_INST") & "\mmmbusy.avi"
        srcani.Visible = True
        srcani.Play()
      End If
      RaiseEvent StatusMessage("Inspecting selections..")
      ' PB.Maximum equals the selection count because DoFill reports the loop index rather than a
      ' percentage; with 120 nodes, the reported values fall between 0 and 119.
      PB.Maximum = oSelectedNodesCollection.Count
      BwAddNodes.RunWorkerAsync()
    Else
      DoFill()
      ' A single selected top node has no iObject in its Tag, only the root path string, so a
      ' synthetic entry with class TOP is built from its text and path.
      If e.NewSelections.Count = 1 AndAlso e.NewSelections(0) Is treeview2.TopNode Then
        _SelectedObject = New ADHelper.iObject
        With _SelectedObject
          .DN = e.NewSelections(0).Text
          .ObjectPath = CStr(e.NewSelections(0).Tag)
          .DisplayName = .DN
          .ObjectClass = "TOP"
          .ObjectName = .DN
        End With
      End If
      RaiseEvent SelectionMade()
    End If
    Try
      ' Opens a directory entry for the selected object with the stored credentials and
      ' authentication type; any exception here, including when no object is selected, is
      ' swallowed.
      _selectedDirectoryObject = New System.DirectoryServices.DirectoryEntry(_SelectedObject.ObjectPath, _Authpackage.Domain & "\" & _Authpackage.UserName, _Authpackage.Password, _Authpackage.authenticationType)
    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Walks oSelectedNodesCollection and appends each iObject tag to MultiSelection. Users not yet
  ''' filled are loaded once through FillSelection, and non-user objects are taken as they are. A
  ''' user whose fill returned early stays unfilled and is left out. _SelectedObject ends as the
  ''' last iObject in the collection; worker and e are passed only on the BwAddNodes path.
  ''' </summary>
  Private Sub DoFill(Optional ByVal worker As System.ComponentModel.BackgroundWorker = Nothing, Optional ByVal e As System.ComponentModel.DoWorkEventArgs = Nothing)
    Dim I As Integer

    Try
      For I = 0 To oSelectedNodesCollection.Count - 1
        If TypeOf (oSelectedNodesCollection(I).Tag) Is ADHelper.iObject Then
          _SelectedObject = CType(oSelectedNodesCollection(I).Tag, ADHelper.iObject)
          If Not _SelectedObject.HasFilled AndAlso _SelectedObject.ObjectClass = "user" Then
            FillSelection(_SelectedObject)
            If worker IsNot Nothing Then
              ' Reports the index, which BwAddNodes_ProgressChanged assigns to PB.Value directly.
              worker.ReportProgress(I)
            End If
          End If
          If _SelectedObject.HasFilled OrElse _SelectedObject.ObjectClass <> "user" Then
            MultiSelection.Add(_SelectedObject)
          End If
        End If

      Next
    Catch ex As Exception
      ' On the synchronous path this reaches AfterSelect's caller; on the worker path it ends up
      ' in RunWorkerCompleted's Error.
      Throw ex
    End Try
  End Sub
  ''' <summary>
  ''' Copies user attributes from the directory into the passed object and sets HasFilled, so DoFill
  ''' never loads it again. If the user entry cannot be fetched, the method returns before HasFilled
  ''' is set.
  ''' </summary>
  Private Sub FillSelection(ByVal IO As ADHelper.iObject)
    Dim oadobject As System.DirectoryServices.DirectoryEntry = Nothing
    Dim oProxies As Object
    Dim proxies As String
    If IO.ObjectClass = "user" Then
      oadobject = Ellerix.Migration.Staging.LDAP.Common.GetAdObject(IO.ObjectPath, _Authpackage.Domain, _Authpackage.UserName, _Authpackage.Password, False, False, Nothing)
      If oadobject Is Nothing Then Return
      With IO
        .FirstName = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "givenName", vbCr)
        .LastName = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "sn", vbCr)
        .Office = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "physicalDeliveryOfficeName", vbCr)
        .Description = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "description", vbCr)
        .WebPage = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "wWWHomePage", vbCr)
        .Street = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "streetAddress", vbCr)
        .POBox = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "postOfficeBox", vbCr)
        .City = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "l", vbCr)
        .State = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "st", vbCr)
        .ZipCode = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "postalCode", vbCr)
        .Country = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "co", vbCr)
        .UserAccountControl = CInt(Ellerix.Migration.Staging.LDAP.Common.GetProp(oadobject, "userAccountControl", False))
        .DN = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "distinguishedName", vbCr)
        .Department = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "department", vbCr)
        .SamAccountName = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "sAMAccountName", vbCr)
        .SourceMailboxDN = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "homeMDB", vbCr)
        .LegacyExchangeDN = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "legacyExchangeDN", vbCr)
      End With
      ' proxyAddresses is multi-valued; it is read with vbCr as the separator and split on the
      ' same character here. Each non-empty value goes to EmailAddresses, and a value starting
      ' with uppercase SMTP becomes PrimarySMTP, with a later match replacing an earlier one.
      proxies = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "proxyAddresses", vbCr)
      If proxies IsNot Nothing AndAlso proxies <> "" Then
        Dim allProxies() As String = proxies.Split(ControlChars.Cr)
        For Each strEmail As String In allProxies
          Try
            If strEmail <> String.Empty Then
              IO.EmailAddresses.Add(strEmail)
              If strEmail.StartsWith("SMTP", StringComparison.Ordinal) Then
                IO.PrimarySMTP = strEmail
              End If
            End If
          Catch ex As Exception

          End Try
        Next
      End If
    End If
    IO.HasDelegates = False
    ' publicDelegates may come back as a single string or as an array; both shapes are appended to
    ' Delegates, which is created on first use. HasDelegates is True whenever the property is
    ' present.
    oProxies = Ellerix.Migration.Staging.LDAP.Common.GetProp(oadobject, "publicDelegates", False)
    If oProxies IsNot Nothing Then
      Try
        IO.HasDelegates = True
        If IO.Delegates Is Nothing Then
          IO.Delegates = New ArrayList
        End If
        If TypeOf (oProxies) Is String Then
          IO.Delegates.Add(oProxies)
        ElseIf TypeOf (oProxies) Is Array Then
          For Each strString As String In CType(oProxies, IEnumerable)
            IO.Delegates.Add(strString)
          Next
        End If
      Catch ex As Exception

      End Try
    End If
    IO.Manager = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "manager", vbCr)
    IO.HomeServer = Ellerix.Migration.Staging.LDAP.Common.GetStringProp(oadobject, "msExchHomeServerName", vbCr)
    ' Set even when the attribute reads returned empty values; only the early return above leaves
    ' it False.
    IO.HasFilled = True
    If oadobject IsNot Nothing Then
      Try
        oadobject.Close()
      Catch ex As Exception

      End Try
    End If
  End Sub
  ''' <summary>
  ''' These keys must match the ones AddTreeNodes and InitializeBrowser look up, since a missing key
  ''' yields Nothing from the Hashtable rather than an error.
  ''' </summary>
  Private Sub LoadImages()
    Dim contact As Bitmap = My.Resources.contact
    Dim CONT As Bitmap = My.Resources.cont
    Dim COMPUTER As Bitmap = My.Resources.computer
    Dim GROUP As Bitmap = My.Resources.group
    Dim USER As Bitmap = My.Resources.user
    Dim OU As Bitmap = My.Resources.OU
    Dim DOMAIN As Bitmap = My.Resources.domain
    Dim SECURITY As Bitmap = My.Resources.FOREIGNSECURITY

    With Images
      .Add("COMPUTER", COMPUTER)
      .Add("CONT", CONT)
      .Add("CONTACT", contact)
      .Add("GROUP", GROUP)
      .Add("USER", USER)
      .Add("OU", OU)
      .Add("DOMAIN", DOMAIN)
      .Add("FOREIGNSECURITY", SECURITY)
    End With
  End Sub

  ''' <summary>
  ''' Runs on a background thread; DoFill there reads oSelectedNodesCollection and MultiSelection,
  ''' which AfterSelect set before starting the worker.
  ''' </summary>
  Private Sub BwAddNodes_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BwAddNodes.DoWork
    DoFill(CType(sender, System.ComponentModel.BackgroundWorker), e)
 
  End Sub

  ''' <summary>
  ''' Raised on the UI thread; any failure setting PB.Value is ignored.
  ''' </summary>
  Private Sub BwAddNodes_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BwAddNodes.ProgressChanged
    Try
      If e IsNot Nothing Then
        PB.Value = e.ProgressPercentage
      End If
    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Undoes the asynchronous setup from AfterSelect, with EndUpdate matching its BeginUpdate, and
  ''' only then raises SelectionMade, so handlers see the finished MultiSelection.
  ''' </summary>
  Private Sub BwAddNodes_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BwAddNodes.RunWorkerCompleted
    RaiseEvent completedWorkAsync()
    srcani.Visible = False
    srcani.Stop()
    Me.treeview2.EndUpdate()
    PB.Visible = False

    RaiseEvent SelectionMade()
  End Sub


  ''' <summary>
  ''' Forwards double-clicks only when at least one node is selected, so handlers can rely on a
  ''' selection existing.
  ''' </summary>
  Private Sub treeview2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles treeview2.DoubleClick
    If treeview2.SelectedNodes.Count = 0 Then
      Return
    Else
      RaiseEvent TreeViewDoubleClick(sender, e)
    End If
  End Sub


End Class
