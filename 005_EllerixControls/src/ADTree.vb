Imports Infragistics.Win.UltraWinTree
Imports System.Text
Imports System.Reflection
Imports System.DirectoryServices
Imports System.Text.RegularExpressions
Imports System.Collections.Generic
Imports System.ComponentModel

Public Class ADTree

    ''' <summary>Contains attributes that can be sent when the selection changes</summary>
    Public Class SelectionChangedArgs
        Inherits EventArgs
        Private _selectedNode As UltraTreeNode

        Public Sub New(node As UltraTreeNode)
            _selectedNode = node
        End Sub

        Public ReadOnly Property SelectedNode As UltraTreeNode
            Get
                Return _selectedNode
            End Get
        End Property
    End Class

    ''' <summary>The method signature for the handler for the selection changed event</summary>
    ''' <param name="sender">The control sending the event</param>
    ''' <param name="e">The attributes being sent with the event</param>
    Public Delegate Sub SelectionChangedEventHandler(sender As Object, e As SelectionChangedArgs)

    'need an event to indicate when the selected object changes
    ''' <summary>Occurs when the selection changes</summary>
    Public Event SelectionChanged As SelectionChangedEventHandler

    ''' <summary>The method signature for the handler for the lost focus event</summary>
    ''' <param name="sender">The control sending the event</param>
    ''' <param name="e">The attributes being sent with the event</param>
    Public Delegate Sub LostFocusEventHandler(sender As Object, e As EventArgs)

    ''' <summary>Occurs when the focus shifts from the control</summary>
    Public Event LostFocus As LostFocusEventHandler

    Private _directoryIs55 As Boolean

    ''' <summary>Indicates if the directory is Netscape Directory Server 5.5</summary>
    Public ReadOnly Property DirectoryIs55 As Boolean
        Get
            Return _directoryIs55
        End Get
    End Property

    ''' <summary>Creates a new instance of the AD tree control</summary>
    Public Sub New()
        Me.New(False)
    End Sub

    ''' <summary>Creates a new instance of the AD tree control using an initial
    ''' connection to the default LDAP server</summary>
    ''' <param name="InitWithLogonServer">Indicates if the control should 
    ''' attempt to bind to the logon server of the current session.
    ''' </param>
    ''' <remarks>The connection is made using the current user's credentials.  If for
    ''' some reason it's necessary to bind to a specific server using alternate credentials
    ''' use the constructor that takes in a DirectoryEntry representing the LDAP server's
    ''' RootDSE.
    ''' If InitWithLogonServer is set to False (the default when calling the
    ''' no-arg constructor), the SetRoot method should be called with a DirectoryEntry
    ''' as its argument to bind to the desired server.  Otherwise, the
    ''' control will be in an inactive state.</remarks>
    Public Sub New(InitWithLogonServer As Boolean)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        If InitWithLogonServer Then
            Try
                _dse = New DirectoryEntry("LDAP://" & Environ("logonserver").Replace("\", ""))
                SetRoot(_dse)
            Catch
                _hasRoot = False
            End Try
        End If
    End Sub

    Public Property TreatGroupsAsContainers() As Boolean
        Get
            Return _treatGroupsAsContainers
        End Get
        Set(ByVal value As Boolean)
            _treatGroupsAsContainers = value
            If _hasRoot Then
                Dim changeSelection As Boolean
                If value Then
                    'update the filter to include groups
                    _dss.Filter = _filter.Replace("))", ")(&(objectclass=group" & IIf(_directoryIs55, "ofnames)(!Is-Delete=TRUE", "") & ")))")
                    RefreshTree()
                Else
                    'move the selection to the parent node, if necessary
                    While String.IsNullOrEmpty(SelectedNode.Tag)
                        SelectedNode.Parent.Selected = True
                        changeSelection = True
                    End While
                    _dss.Filter = _filter
                    RefreshTree()
                End If

                ' Raised here because the selection was moved by code, not by a click or key.
                If changeSelection Then RaiseEvent SelectionChanged(Me, New SelectionChangedArgs(SelectedNode))
            End If
        End Set
    End Property

    'simple constructor to set the root object
    ''' <summary>Creates a new instance of the AD tree control</summary>
    ''' <param name="root">The root object representing the AD domain 
    ''' to be displayed by the tree.</param>
    Public Sub New(root As DirectoryEntry)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        SetRoot(root)
    End Sub

    ''' <summary>Gets the root node of the tree</summary>
    Public ReadOnly Property TopNode As UltraTreeNode
        Get
            Return tree.TopNode
        End Get
    End Property


    ''' <summary>
    ''' Starts as an empty entry, so SetRoot always has one to close.
    ''' </summary>
    Private _dse As New DirectoryEntry
    Private _dserootpath As String
    Private _dss As New DirectorySearcher
    Private _filter As String = defaultFilter
    Private Const defaultFilter As String = "(|(&(objectclass=organizationalUnit)(!objectclass=view-root))(objectclass=organization)(objectclass=container)(objectclass=locality))"

    ''' <summary>Gets or sets the items to be displayed in the tree</summary>
    ''' <value>The root object representing the AD root to be displayed by
    ''' the tree.</value>
    Public Property TreeRoot() As DirectoryEntry
        Get
            Return _dse
        End Get
        Set(value As DirectoryEntry)
            SetRoot(value)
        End Set
    End Property

    Private Shared Function CreateDirectorySearcher(RootDE As DirectoryEntry, _
            Scope As DirectoryServices.SearchScope, Filter As String, _
            ParamArray PropertiesToLoad() As String) As DirectorySearcher
        Dim DirSearcher As New DirectorySearcher(RootDE) '<-- Create a "blank" DirectorySearcher object
        'Now set the properties of the Searcher with properties defined as per
        'the method param's
        With DirSearcher
            .PropertiesToLoad.Clear()
            'Do we want to search all attributes?  If user brings back values in a dictionary (aka Hash table)
            'then we can search ALL attributes.  If it's a datagrid-populating function, then we don't
            'particularly want to search all the attributes of our objects for perf reasons.
            If (PropertiesToLoad IsNot Nothing) AndAlso (PropertiesToLoad.Length <> 0) Then
                .PropertiesToLoad.AddRange(PropertiesToLoad)
            End If
            .SearchScope = Scope 'Specify scope 
            'AD deals with paged search results a little differently than other LDAP Directories
            'For performance, the default page size for AD is 1000 results...
            'for Netscape Directory Server based products, the server will automatically enforce
            'not view more than 99 entries at a time, so we enforce a smaller pagesize in
            'recognition of this quirk
            If Regex.IsMatch(RootDE.Path, ",o=[!-ÿ]+$") Then 'If we're talking to IPlanet/Netscape, restrict page size
                .PageSize = 99
            Else 'We're talking to AD, can support up to 1000 per page; we figure 250 is a good compromise
                .PageSize = 250
            End If
            .ReferralChasing = ReferralChasingOption.External 'Normally not needed, but if we're working with multiple servers/ports...
            .Filter = Filter
            'We don't want our resultsets to be unbounded...
            .ServerTimeLimit = New TimeSpan(0, 5, 0) '= 5 minutes
            .ClientTimeout = New TimeSpan(0, 5, 0) '= 5 minutes
            .ServerPageTimeLimit = New TimeSpan(0, 5, 0) '= 5 minutes
        End With 'End setting parameters for search
        Return DirSearcher
    End Function

    ''' <summary>Creates and sets the root node of the tree</summary>
    ''' <param name="root">The root object representing the top of the 
    ''' tree.</param>
    ''' <param name="ContainerFilter">String that denotes OU value for filtering.</param>
    Public Sub SetRoot(root As DirectoryEntry, Optional ContainerFilter As String = "")
        tree.Nodes.Clear()
        'Filter default filter with OUname, if any
        If Not String.IsNullOrEmpty(ContainerFilter) Then
            _filter = defaultFilter.Replace("))", ")" & ContainerFilter & ")")
        Else
            _filter = defaultFilter
        End If

        'close the old entry, if any, to free resources
        If _dse IsNot Nothing Then
            ' Errors from closing or disposing are ignored so re-rooting always goes on.
            Try
                _dse.Close()
            Catch ex As Exception
            End Try
        End If

        'dispose of old DirectorySearcher to free resources
        If _dss IsNot Nothing Then
            Try
                _dss.Dispose()
            Catch ex As Exception
            End Try
        End If

        'determine if root references a RootDSE object or directory partition
        If root.Path.EndsWith("/RootDSE", StringComparison.OrdinalIgnoreCase) OrElse _
                root.Path.Split("/"c).Length = 3 Then
            'root references a RootDSE object
            If Not root.Path.EndsWith("/RootDSE", StringComparison.OrdinalIgnoreCase) Then
                'user has not appended /RootDSE to root path, make sure path references RootDSE
                root.Path &= "/RootDSE"
            End If
            'throw away the RootDSE portion of the path
            _dserootpath = root.Path.Replace("/RootDSE", "")
            'set root to the default naming context
            If root.Properties.Contains("defaultnamingcontext") Then
                root.Path = _dserootpath & "/" & root.Properties("defaultnamingcontext").Value
            Else
                'use the first attribute we can to get a default naming context
                root.RefreshCache(New String() {"namingContexts"})
                ' Without defaultNamingContext, the first naming context starting with "o=" is
                ' used. If none does, the path stays at RootDSE.
                For Each nc As String In CType(root.Properties("namingcontexts").Value, IEnumerable)
                    If nc.StartsWith("o=", StringComparison.OrdinalIgnoreCase) Then
                        root.Path = _dserootpath & "/" & nc
                        Exit For
                    End If
                Next
            End If
        Else
            _dserootpath = String.Join("/", root.Path.Split("/".ToCharArray(), 4), 0, 3)
        End If 'finishing the part where we point to RootDSE

        _dse = root
        ' The searcher is bound to the new root with one-level scope, so each expansion lists only
        ' direct children.
        _dss = CreateDirectorySearcher(_dse, DirectoryServices.SearchScope.OneLevel, _filter, Nothing)
        Dim rootNode As DirectoryNode = New DirectoryNode(root.Path, root.Name)
        tree.Nodes.Add(rootNode)

        With rootNode
            root.RefreshCache(New String() {"distinguishedName"})
            ' "/" in the DN is escaped as "\/" because it separates server and DN in the ADsPaths
            ' built from these tags.
            .Tag = root.Properties("distinguishedName").Value.ToString.Replace("/", "\/")
            ' A DN ending in an "o=" component marks a 5.5 directory, which switches group
            ' handling, display attributes and the group filter.
            If Regex.IsMatch(.Tag.ToString, "(?:^|,)o=[ -ÿ]+$", RegexOptions.IgnoreCase) Then
                _directoryIs55 = True
            Else
                _directoryIs55 = False
            End If

            'Load just enough information to support display of the tree control
            _dss.PropertiesToLoad.AddRange(New String() {"distinguishedname", "cn", "admin-display-name", "rdn", "displayName"})

            'add a single expandable node under root
            .Nodes.Add(Now.Ticks.ToString & .RootNode.GetNodeCount(True), ChrW(160))
        End With

        ' Expanding the root fires BeforeExpand on the placeholder, which loads the first level.
        tree.TopNode.Expanded = True 'Expand to see user objects
        ' Set last, so TreatGroupsAsContainers only touches the searcher once a root exists.
        _hasRoot = True

    End Sub

    Private Shared Function CloneDirEntry(source As DirectoryEntry, Optional NewPath As String = "") As DirectoryEntry
        Dim result As New DirectoryEntry
        If String.IsNullOrEmpty(NewPath) Then
            result.Path = source.Path
        Else
            result.Path = NewPath
        End If
        result.AuthenticationType = source.AuthenticationType
        'now, copy over the credentials, if any, from the source DE
        result.GetType().GetField("credentials", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(result, _
            source.GetType.GetField("credentials", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(source), _
            BindingFlags.Instance, Nothing, Nothing)
        Return result
    End Function

    ''' <summary>Expands the tree structure from the root node to select the node
    ''' that matches the given distinguished name.</summary>
    ''' <param name="DN">The distinguished name to be found.</param>
    Public Function SetNodeFromDN(DN As String) As Boolean

        'set root to the node that matches the given DN
        If String.IsNullOrEmpty(DN) Then Return False

        'find all RDNs in given DN, store into stack
        Dim attrTypesToFind As New Regex("(?<=(?:,|^)(?<precede>DC|CN|OU|O|STREET|L|ST|C|UID)=).+?(?:(?=,(?:DC|CN|OU|O|STREET|L|ST|C|UID)=)|$)", RegexOptions.IgnoreCase)
        Dim rdns As MatchCollection = attrTypesToFind.Matches(DN)
        Dim rdnStack As New Stack(Of String)
        'add RDNs to the stack, except for the RDN(s) in the root node
        For Each rdn As Match In rdns
            ' DC components are skipped because the root node already covers them. A DN lists the
            ' leaf first, so pushing in order leaves the topmost RDN on top: "CN=a,OU=b,DC=x" pops
            ' "OU=b" before "CN=a".
            If Not rdn.Groups("precede").Value.Equals("dc", StringComparison.OrdinalIgnoreCase) Then rdnStack.Push(rdn.Groups("precede").Value & "=" & rdn.Value)
        Next
        Dim root As UltraTreeNode = tree.TopNode
        'expand the tree to the parent OU
        'We assume tree.TopNode is at the very top of the tree (no dark magic like sorting or a view root...)
        tree.TopNode.Selected = True
        Dim activeKey As String = tree.TopNode.Key
        Dim protocol As String = "", server As String = "", port As String = ""
        Dim activeDN As String = ExtractDN(activeKey, protocol, server, port)
        Dim rootpath As String = tree.TopNode.Key.Replace(activeDN, "")
        While rdnStack.Count <> 0
            Dim Nit As UltraTreeNode = tree.GetNodeByKey(String.Format("{0}{1},{2}", rootpath, rdnStack.Pop(), activeDN))
            If Nit Is Nothing Then Return False
            'select the parent OU in the tree
            Dim tmpDN As String = Nit.Key
            ' ExtractDN only writes the outputs it finds, so they are cleared before each call.
            port = "" : server = "" : protocol = ""
            activeDN = ExtractDN(tmpDN, port, server, protocol)
            ' Selecting raises AfterSelect, which expands the node when ExpandNodeAfterSelect is
            ' set. That loads its children so the next key lookup can find them.
            Nit.Selected = True
        End While
        Return True
    End Function

    Private Sub ExpandNode(node As DirectoryNode)
        'If node is an actual LDAP object, get immediate children of 
        'node and add them as nodes in the tree 
        'node should correspond to a path 
        'in the structure

        'perform a 1-level LDAP search under node
        Dim newRoot As DirectoryEntry = CloneDirEntry(_dse, _dserootpath & "/" & DNFromNode(node))
        newRoot.RefreshCache(New String() {"distinguishedName", "objectClass"})
        _dss.SearchRoot = newRoot

        'We MUST expand groups as a special case because Active Directory, as of Windows 2003,
        'does not support 1-level searches on group objects. Any attempt to do so returns an 
        'object not found error. 

        If _directoryIs55 Then
            'it may be possible to encounter a member value that is actually an object
            'that was deleted out from underneath the parent group.  The net result is that we need to re-fetch each
            'object and determine if it really exists before we add it.
            If newRoot.SchemaClassName.Equals("groupofnames", StringComparison.OrdinalIgnoreCase) Then
                ' A single-valued member attribute comes back as a string, not an array, so it is
                ' wrapped to let one loop handle one or many members.
                Dim members = _dss.SearchRoot.Properties("member").Value
                If Not TypeOf (members) Is Array Then members = New String() {CStr(members)}
                For Each memberdn As String In members
                    'refetch and check for deletion here
                    _dss.SearchRoot = CloneDirEntry(_dse, _dserootpath & "/" & memberdn)
                    Try
                        ' Reading SchemaClassName binds to the entry, so a member deleted from the
                        ' directory throws here and is skipped by the empty Catch.
                        Dim schemaCls As String = _dss.SearchRoot.SchemaClassName
                        ' Base scope makes the search return only the member itself.
                        _dss.SearchScope = DirectoryServices.SearchScope.Base
                        LoadExpandedItems(node)
                    Catch ex As Exception
                    End Try
                    _dss.SearchRoot.Dispose()
                Next
            Else
                'not a group object; 1-level searches work normally
                _dss.SearchScope = DirectoryServices.SearchScope.OneLevel
                ' The scope is set again because an earlier group expansion leaves the shared
                ' searcher at Base.
                LoadExpandedItems(node)
            End If
        Else
            'directory is Active Directory
            'special-case for groups: one-level searching doesn't work on this class but the 
            'member values are usable
            If _treatGroupsAsContainers AndAlso _dss.SearchRoot.SchemaClassName = "group" AndAlso _
                    _dss.SearchRoot.Properties("member").Count <> 0 Then
                Dim members = _dss.SearchRoot.Properties("member").Value
                If Not TypeOf (members) Is Array Then members = New String() {CStr(members)}
                For Each memberdn As String In members
                    _dss.SearchRoot = CloneDirEntry(_dse, _dserootpath & "/" & memberdn)
                    _dss.SearchScope = DirectoryServices.SearchScope.Base
                    LoadExpandedItems(node)
                    _dss.SearchRoot.Dispose()
                Next
            Else
                'not a group object; 1-level searches work normally
                _dss.SearchScope = DirectoryServices.SearchScope.OneLevel
                LoadExpandedItems(node)
            End If
        End If
        newRoot.Dispose()
    End Sub

    Private Sub LoadExpandedItems(node As UltraTreeNode)
        Using results As SearchResultCollection = _dss.FindAll
            For Each res As SearchResult In results
                ' When a node with this lowercase path key already exists, the key is built from
                ' the path hash and ticks instead. This lets the same object appear under more
                ' than one parent, such as a member of two groups. The text comes from cn on a 5.5
                ' directory and from displayName otherwise.
                If tree.GetNodeByKey(res.Path.ToLower) IsNot Nothing Then
                    Dim subnode As New DirectoryNode(res.Path.GetHashCode & "::::" & Now.Ticks.ToString, res.Properties(If(_directoryIs55, "cn", "displayName"))(0))
                    'create a new subnode as needed
                    node.Nodes.Add(subnode)
                    With subnode
                        If res.GetDirectoryEntry().SchemaClassName.Equals("group", StringComparison.OrdinalIgnoreCase) OrElse _
                           res.GetDirectoryEntry().SchemaClassName.Equals("groupofnames", StringComparison.OrdinalIgnoreCase) Then
                            .Override.NodeAppearance.Image = My.Resources.GroupsFolder216x16x32
                            .Override.Tag = res.Path.Substring(_dserootpath.Length + 1)
                        Else
                            .Tag = GetRDN(res)
                        End If
                        .Nodes.Add(Now.Ticks.ToString & node.RootNode.GetNodeCount(True), ChrW(160))
                    End With
                Else
                    'create subnode in tree
                    Dim subnode As New DirectoryNode(res.Path.ToLower, res.GetDirectoryEntry().Name.Split("=".ToCharArray(), 2)(1))
                    node.Nodes.Add(subnode)
                    With subnode
                        If res.GetDirectoryEntry().SchemaClassName.Equals("groupofnames", StringComparison.OrdinalIgnoreCase) OrElse _
                           res.GetDirectoryEntry().SchemaClassName.Equals("group", StringComparison.OrdinalIgnoreCase) Then
                            .Override.NodeAppearance.Image = My.Resources.GroupsFolder216x16x32
                            .Override.Tag = res.Path.Substring(_dserootpath.Length + 1)
                        Else
                            .Tag = GetRDN(res)
                        End If
                        .Nodes.Add(Now.Ticks.ToString & node.RootNode.GetNodeCount(True), ChrW(160))
                    End With
                End If
            Next
        End Using
    End Sub

    Private Function GetRDN(de As SearchResult) As String
        'get the rdn from the given object
        Dim iterator As Match = Regex.Match(CStr(de.Properties("distinguishedName")(0)), ".+?(?<!\\),")
        Return iterator.Value.Substring(0, iterator.Value.Length - 1).Replace("/", "\/")
    End Function

    Public Shared Function TranslateDNPath(inputStr As String) As String

        Dim strToken As String
        Dim strDN As StringBuilder
        Dim matches As MatchCollection = Nothing
        Dim pattern As String = "(?<=(?:,|^)(?<precede>DC|CN|OU|O|STREET|L|ST|C|UID)=).+?(?:(?=,(?:DC|CN|OU|O|STREET|L|ST|C|UID)=)|$)"

        Dim objCxnType As String = "", server As String = "", port As String = ""
        'Take apart the incoming string to remove conn info and protocols...
        Dim DNPath As String = ExtractDN(inputStr, server, port, objCxnType)
        Dim output As String = ""
        'If there's conn info, stick protocols etc...
        If objCxnType <> "" Then
            output = objCxnType & "://"
            If server <> "" Then
                output &= server
                If port <> "" Then
                    output &= ":" & port
                End If
                output &= "/"
            End If
        End If

        Try
            Dim dnRegex As New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Compiled Or RegexOptions.Singleline)
            matches = dnRegex.Matches(DNPath)

            strDN = New StringBuilder("")
            Dim tok As Match

            If matches.Count > 0 Then
                For Each tok In matches
                    strToken = TranslateToken(tok.Value)

                    If String.IsNullOrEmpty(strToken) Then
                        Throw New ArgumentException(String.Format("TranslateDNPath: invalid RDN {0}", tok.Value))
                    End If

                    If strDN.Length > 0 Then
                        strDN.Append(String.Format(",{0}={1}", tok.Groups("precede").Value, strToken))
                    Else
                        strDN.Append(String.Format("{0}={1}", tok.Groups("precede").Value, strToken))
                    End If
                Next
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return output & strDN.ToString()
    End Function

    Public Shared Function TranslateToken(inputStr As String) As String
        'translates a naming attribute value to a DN-Legal equivalent
        'as per RFC-2253, Section 3.
        'If the token is already legal, the original value is
        'returned.
        'Reserved tokens:    Comma/Semicolon : ","/";"
        '                         Plus : "+"
        '                    Quotation : """
        '                Angle Bracket : "<"/">"
        '                   Backslash : "\"

        If (inputStr Is Nothing) OrElse (inputStr = "") Then
            ' Returns Nothing for null or empty input, which TranslateDNPath treats as an invalid
            ' RDN.
            Return Nothing
        End If

        If inputStr.StartsWith(" ") Then 'Careful replace here!
            'Replace the leading space with the encoded version \20 or \ + Asc(" ")
            inputStr = "\" & 32.ToString("X2") & inputStr.Substring(1)
        ElseIf inputStr.StartsWith("#") Then 'This is quite important; an LDAP search for #PCDATA is not the same as \#PCDATA!!!  
            ' A leading "#" becomes "\23", the hex of 35.
            inputStr = "\" & 35.ToString("X2") & inputStr.Substring(1)
        End If

        ' A trailing space becomes "\20" unless it is already escaped as "\ ".
        If inputStr.EndsWith(" ") AndAlso Not inputStr.EndsWith("\ ") Then
            inputStr = inputStr.Substring(0, inputStr.Length - 1) & "\20"
        End If

        ' Without reserved characters the value is returned after only the space and "#" handling.
        If Regex.IsMatch(inputStr, "[/<>;""=,+\r\n]") = False Then
            Return inputStr
        End If

        Try
            ' First pass: reserved characters already preceded by a backslash, and doubled
            ' backslashes, are replaced by their hex code, keeping the existing backslash. "a\,b"
            ' becomes "a\2Cb".
            inputStr = EncodeTokenIntoHexByPattern(inputStr, "(?<=\\)(?<reserved>[/<>;""=,+\r\n])|(?<=\\)(?<reserved>\\)(?![/<>;""=,+\r\n])", "reserved")
            ' Second pass: unescaped reserved characters, and backslashes not followed by two hex
            ' digits, get a backslash and their hex code, so "a,b" becomes "a\2Cb". Escapes from
            ' the first pass are left as they are. Any failure returns an empty string, which
            ' TranslateDNPath rejects.
            Return EncodeTokenIntoHexByPattern(inputStr, "(?<!\\)(?<reserved>[/<>;""=,+\r\n])|(?<reserved>\\)(?![0-9a-f]{2})", "reserved", False)
        Catch
            Return String.Empty
        End Try
    End Function

    Private Shared Function EncodeTokenIntoHexByPattern(inputStr As String, _
        pattern As String, replGrp As String, _
        Optional ignoreBackSlash As Boolean = True, _
        Optional options As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline) As String
        'Replaces each reserved character found by the pattern with its hex code,
        'building the output by hand rather than with Regex.Replace
        Dim matches As MatchCollection = Regex.Matches(inputStr, pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim output As New StringBuilder()
        If matches.Count > 0 Then
            Dim index As Integer = 0
            For Each Token As Match In matches
                ' Each match is a single character, so copying resumes one character past it.
                ' Example: "a,b" with a match at 1 copies "a", appends the code, then copies "b".
                Dim offset As Integer = Token.Groups(replGrp).Captures(0).Index
                Dim [char] As String = Token.Groups(replGrp).Value
                output.Append(inputStr.Substring(index, offset - index))
                If ignoreBackSlash Then
                    output.Append(Asc(Token.Groups(replGrp).Value).ToString("X2"))
                Else
                    output.Append("\")
                    output.Append(Asc(Token.Groups(replGrp).Value).ToString("X2"))
                End If
                index = Token.Groups(replGrp).Captures(0).Index + 1 'move to the first character after this match
            Next
            output.Append(inputStr.Substring(index, inputStr.Length - index))
        Else
            output.Append(inputStr)
        End If
        Return output.ToString

    End Function


    Public Shared Function ExtractDN(inputStr As String, ByRef server As String, ByRef port As String, ByRef connectionType As String) As String
        'Extracts and breaks up LDAP dn and its components from inputStr

        'Look for protocol, server, port, optionally etc.
        Dim objDN As String = ""
        Dim ObjTokenMatch As Match = Regex.Match(inputStr, "(?:^(?<ConnType>LDAP|GC)://(?:(?<server>[\w!@#$%^&()-_'{}.~]+?)(?::(?<port>\d+))?/)?)?(?<dn>(?:CN|OU|DC|O|STREET|L|ST|C|UID)=.+)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If (ObjTokenMatch.Success) Then
            objDN = ObjTokenMatch.Groups("dn").Value
            If ObjTokenMatch.Groups("ConnType").Success Then connectionType = ObjTokenMatch.Groups("ConnType").Value.ToUpper()
            If ObjTokenMatch.Groups("server").Success Then server = ObjTokenMatch.Groups("server").Value
            If ObjTokenMatch.Groups("port").Success Then port = ObjTokenMatch.Groups("port").Value
        Else
            Throw New ArgumentException("ObjectDN parameter is invalid in ExtractADSPrefix")
        End If

        Return objDN
    End Function


    ''' <summary>
    ''' Builds a DN by joining each node's RDN Tag with its parents' Tags, up to the root, whose Tag
    ''' holds the whole base DN. Example: "OU=b" under "OU=a" under a root tagged "DC=x,DC=y" gives
    ''' "OU=b,OU=a,DC=x,DC=y".
    ''' </summary>
    Private Shared Function DNFromNode(node As UltraTreeNode) As String
        If node.Parent Is Nothing Then 'We're at a side root 
            Return node.Tag
        ElseIf String.IsNullOrEmpty(node.Tag) Then
            Return node.Override.Tag
        Else
            Return node.Tag & "," & DNFromNode(node.Parent) 'Work our way up accumulating node names
        End If
    End Function

    ''' <summary>Repopulates the structure of a subtree (or entire tree) with up-to-date values</summary>
    ''' <param name="EntireTree">determines whether to update the entire tree (True) or the selected node (False).</param>
    Public Sub RefreshTree(Optional EntireTree As Boolean = False)
        ' Collapsing, then adding a placeholder and expanding again makes BeforeExpand reload the
        ' children from the directory.
        If EntireTree Then
            With tree.TopNode
                .Nodes.Clear()
                .Expanded = False
                .Nodes.Add(Now.Ticks.ToString & .GetNodeCount(True), ChrW(160))
                .Expanded = True
            End With
        Else
            With SelectedNode
                .Nodes.Clear()
                .Expanded = False
                .Nodes.Add(Now.Ticks.ToString & .GetNodeCount(True), ChrW(160))
                .Expanded = True
            End With
        End If
    End Sub

    ''' <summary>Indicates if the user has made a selection</summary>
    Public ReadOnly Property HasSelection As Boolean
        Get
            Return tree.SelectedNodes.Count > 0
        End Get
    End Property

    Private _prevNode As UltraTreeNode

    ''' <summary>A class to hold directory node information</summary>
    Public Class DirectoryNode
        Inherits UltraTreeNode

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(key As String, value As Object)
            MyBase.New(key, value)
        End Sub

        Public ReadOnly Property DistinguishedName As String
            Get
                Return DNFromNode(Me)
            End Get
        End Property
    End Class

    ''' <summary>Gets the selected node or the active node</summary>
    Public ReadOnly Property SelectedNode As DirectoryNode
        Get
            ' Falls back to the active node when nothing is selected. Both can be Nothing.
            If tree.SelectedNodes.Count <> 0 Then 'We actively clicked a node
                Return tree.SelectedNodes(0)
            Else
                Return tree.ActiveNode
            End If
        End Get
    End Property

    Public ReadOnly Property SelectedEntry As DirectoryEntry
        Get
            ' Each read builds a new DirectoryEntry carrying the root's credentials.
            Return CloneDirEntry(_dse, _dserootpath & "/" & DNFromNode(SelectedNode))
        End Get
    End Property

    Public Property BorderStyle As Infragistics.Win.UIElementBorderStyle
        Get
            Return tree.BorderStyle
        End Get
        Set(value As Infragistics.Win.UIElementBorderStyle)
            tree.BorderStyle = value
        End Set
    End Property

    Private _expandNodeAfterSelect As Boolean = True

    ''' <summary>Indicates if a node should be expanded when the user clicks on
    ''' it. When set to false nodes are not expanded when clicked.</summary>
    ''' <value>Set to true to expand the node when clicked, or false to not
    ''' expand.</value>
    <DefaultValue(True)> _
    Public Property ExpandNodeAfterSelect As Boolean
        Get
            Return _expandNodeAfterSelect
        End Get
        Set(ByVal value As Boolean)
            _expandNodeAfterSelect = value
        End Set
    End Property

    Private _hasRoot As Boolean
    Private _treatGroupsAsContainers As Boolean
    Private _afterSelectFired As Boolean
    Private Sub tree_AfterSelect(sender As Object, e As SelectEventArgs) Handles tree.AfterSelect
        ' _afterSelectFired is set only when the selection moves to a different node. As a result,
        ' SelectionChanged is raised at most once per change, on the next KeyUp or MouseUp.
        If e.NewSelections.Count AndAlso Not _prevNode Is e.NewSelections(0) Then
            _afterSelectFired = True
        ElseIf _prevNode Is Nothing Then
            _afterSelectFired = True
        End If

        ' Expand the node when selected.
        If _expandNodeAfterSelect AndAlso e.NewSelections.Count <> 0 Then
            e.NewSelections(0).Expanded = True
        End If

        If e.NewSelections.Count Then
            _prevNode = e.NewSelections(0)
        Else
            _prevNode = Nothing
        End If


    End Sub


    Private Sub tree_BeforeExpand(sender As Object, e As CancelableNodeEventArgs) Handles tree.BeforeExpand
        'Expand a directory node...
        If e.TreeNode.Nodes.Count AndAlso e.TreeNode.Nodes(0).Text = ChrW(160) Then
            e.TreeNode.Nodes.Clear()
            ExpandNode(e.TreeNode) 'Calling ExpandNode repopulates the new children of node
        End If
    End Sub

    Private Sub tree_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tree.KeyUp, MyBase.KeyUp
        If e.KeyCode = Keys.F5 Then
            ' Shift+F5 reloads the whole tree, and F5 alone reloads the selected node.
            If (e.Modifiers And Keys.Shift) = Keys.Shift Then
                RefreshTree(True)
            Else
                RefreshTree()
            End If
        End If

        If e.KeyCode = Keys.Escape Then
            ' Escape leaves _afterSelectFired set, so a pending selection change is still reported
            ' on a later key or mouse release.
            RaiseEvent LostFocus(sender, Nothing)
        Else
            If _afterSelectFired AndAlso tree.SelectedNodes.Count Then
                RaiseEvent SelectionChanged(sender, New SelectionChangedArgs(tree.SelectedNodes(0)))
            End If
            _afterSelectFired = False
        End If
    End Sub

    Private Sub tree_MouseUp(sender As Object, e As MouseEventArgs) Handles tree.MouseUp
        If _afterSelectFired AndAlso tree.SelectedNodes.Count Then
            RaiseEvent SelectionChanged(sender, New SelectionChangedArgs(tree.SelectedNodes(0)))
        End If
        _afterSelectFired = False
    End Sub

End Class
