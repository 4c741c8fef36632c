' Stand-in for Infragistics.Win.UltraWinTree (NetAdvantage WinForms tree): UltraTree over the
' Windows Forms tree view, its nodes over tree nodes, keyed, with Ctrl+click multiple selection
' where the override allows it, and the events the forms handle.
Namespace Infragistics.Win.UltraWinTree

    Public Enum SelectType
        [Default] = 0
        None
        [Single]
        Extended
    End Enum

    Public Enum SortType
        [Default] = 0
        None
        Ascending
        Descending
    End Enum

    Public Enum ShowExpansionIndicator
        [Default] = 0
        Always
        Never
        CheckOnExpand
    End Enum

    ''' <summary>Settings of a tree or of one node.</summary>
    Public Class Override
        Public Property AllowCopy As DefaultableBoolean
        Public Property AllowCut As DefaultableBoolean
        Public Property AllowDelete As DefaultableBoolean
        Public Property AllowPaste As DefaultableBoolean
        Public Property SelectionType As SelectType
        Public Property Sort As SortType
        Public Property ShowColumns As DefaultableBoolean
        Public Property ShowExpansionIndicator As ShowExpansionIndicator
        Public Property Tag As Object
        Public Property NodeAppearance As New Appearance
    End Class

    Public Class UltraTreeNodeColumn
        Public Property Key As String
    End Class

    Public Class UltraTreeColumnSet
        Public Property Key As String
        Public ReadOnly Property Columns As New List(Of UltraTreeNodeColumn)
    End Class

    Public Class UltraTreeColumnSettings
        Public ReadOnly Property ColumnSets As New List(Of UltraTreeColumnSet)
    End Class

    ''' <summary>The images shown left of a node's text: an index or key of the tree's image list, or an image.</summary>
    Public Class NodeImagesCollection
        Inherits System.Collections.ObjectModel.Collection(Of Object)

        Private ReadOnly _node As UltraTreeNode

        Friend Sub New(ByVal node As UltraTreeNode)
            _node = node
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Object)
            MyBase.InsertItem(index, item)
            _node.ShowImage()
        End Sub
    End Class

    ''' <summary>The child nodes of a tree or node, as UltraTreeNodes.</summary>
    Public Class TreeNodesCollection
        Implements IEnumerable

        Private ReadOnly _nodes As TreeNodeCollection

        Friend Sub New(ByVal nodes As TreeNodeCollection)
            _nodes = nodes
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _nodes.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraTreeNode
            Get
                Return CType(_nodes(index), UltraTreeNode)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraTreeNode
            Get
                Return CType(_nodes(key), UltraTreeNode)
            End Get
        End Property

        Public Function Add(ByVal node As UltraTreeNode) As UltraTreeNode
            _nodes.Add(node)
            node.ShowImages()
            Return node
        End Function

        Public Function Add(ByVal key As String) As UltraTreeNode
            Return Add(New UltraTreeNode(key))
        End Function

        Public Function Add(ByVal key As String, ByVal text As String) As UltraTreeNode
            Return Add(New UltraTreeNode(key, text))
        End Function

        Public Sub AddRange(ByVal nodes As UltraTreeNode())
            For Each node As UltraTreeNode In nodes
                Add(node)
            Next
        End Sub

        Public Sub Remove(ByVal node As UltraTreeNode)
            _nodes.Remove(node)
        End Sub

        ''' <summary>Removes the nodes; those of them that were selected are no longer.</summary>
        Public Sub Clear()
            Dim tree As UltraTree = If(_nodes.Count = 0, Nothing, TryCast(_nodes(0).TreeView, UltraTree))
            _nodes.Clear()
            If tree IsNot Nothing Then tree.SelectedNodes.Where(Function(n) n.TreeView Is Nothing).ToList().ForEach(Function(n) tree.SelectedNodes.Remove(n))
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _nodes.GetEnumerator()
        End Function
    End Class

    Public Class UltraTreeNode
        Inherits TreeNode

        Public Sub New()
            LeftImages = New NodeImagesCollection(Me)
        End Sub

        Public Sub New(ByVal key As String)
            Me.New(key, key)
        End Sub

        Public Sub New(ByVal key As String, ByVal text As String)
            Me.New()
            Name = key
            Me.Text = text
        End Sub

        Public ReadOnly Property LeftImages As NodeImagesCollection
        Public Property Override As New Override

        Public Property Key As String
            Get
                Return Name
            End Get
            Set(ByVal value As String)
                Name = value
            End Set
        End Property

        Public Shadows ReadOnly Property Nodes As TreeNodesCollection
            Get
                Return New TreeNodesCollection(MyBase.Nodes)
            End Get
        End Property

        Public Shadows ReadOnly Property Parent As UltraTreeNode
            Get
                Return TryCast(MyBase.Parent, UltraTreeNode)
            End Get
        End Property

        Public ReadOnly Property RootNode As UltraTreeNode
            Get
                Dim node As UltraTreeNode = Me
                While node.Parent IsNot Nothing
                    node = node.Parent
                End While
                Return node
            End Get
        End Property

        Public Property Expanded As Boolean
            Get
                Return IsExpanded
            End Get
            Set(ByVal value As Boolean)
                If value Then Expand() Else Collapse()
            End Set
        End Property

        Public Property Selected As Boolean
            Get
                Dim tree As UltraTree = TryCast(TreeView, UltraTree)
                Return tree IsNot Nothing AndAlso tree.SelectedNodes.Contains(Me)
            End Get
            Set(ByVal value As Boolean)
                Dim tree As UltraTree = TryCast(TreeView, UltraTree)
                If tree Is Nothing Then Return
                If value Then
                    tree.SelectedNode = Me
                ElseIf tree.SelectedNodes.Contains(Me) Then
                    tree.SelectedNodes.Remove(Me)
                    If tree.SelectedNode Is Me Then tree.SelectedNode = Nothing
                End If
            End Set
        End Property

        Private _enabled As Boolean = True
        Private _hiddenFrom As TreeNodeCollection

        ''' <summary>A disabled node is shown greyed.</summary>
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                ForeColor = If(value, Color.Empty, SystemColors.GrayText)
            End Set
        End Property

        ''' <summary>A hidden node leaves its parent's nodes until it is shown again.</summary>
        Public Property Visible As Boolean
            Get
                Return _hiddenFrom Is Nothing
            End Get
            Set(ByVal value As Boolean)
                If Not value AndAlso _hiddenFrom Is Nothing Then
                    _hiddenFrom = If(MyBase.Parent IsNot Nothing, MyBase.Parent.Nodes, If(TreeView Is Nothing, Nothing, TreeView.Nodes))
                    If _hiddenFrom IsNot Nothing Then Remove()
                ElseIf value AndAlso _hiddenFrom IsNot Nothing Then
                    _hiddenFrom.Add(Me)
                    _hiddenFrom = Nothing
                End If
            End Set
        End Property

        Public Sub BringIntoView()
            EnsureVisible()
        End Sub

        ''' <summary>A copy of the node and its children, with key, text, tag and images.</summary>
        Public Overrides Function Clone() As Object
            Dim copy As New UltraTreeNode(Key, Text)
            copy.Tag = Tag
            copy.Override = Override
            For Each image As Object In LeftImages
                copy.LeftImages.Add(image)
            Next
            For Each child As UltraTreeNode In Nodes
                copy.Nodes.Add(CType(child.Clone(), UltraTreeNode))
            Next
            Return copy
        End Function

        ''' <summary>Shows the first left image, or the override's node image, once the node is in a tree.</summary>
        Friend Sub ShowImage()
            Dim tree As UltraTree = TryCast(TreeView, UltraTree)
            If tree Is Nothing Then Return
            Dim image As Object = If(LeftImages.Count > 0, LeftImages(0), Override.NodeAppearance.Image)
            If image Is Nothing Then Return
            If TypeOf image Is Image Then image = tree.ImageKeyOf(CType(image, Image))
            If TypeOf image Is String Then
                ImageKey = CStr(image) : SelectedImageKey = CStr(image)
            Else
                ImageIndex = CInt(image) : SelectedImageIndex = CInt(image)
            End If
        End Sub

        Friend Sub ShowImages()
            ShowImage()
            For Each child As UltraTreeNode In Nodes
                child.ShowImages()
            Next
        End Sub
    End Class

    Public Class SelectedNodesCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraTreeNode)
    End Class

    Public Class NodeEventArgs
        Inherits EventArgs

        Public Sub New(ByVal node As UltraTreeNode)
            TreeNode = node
        End Sub

        Public ReadOnly Property TreeNode As UltraTreeNode
    End Class

    Public Class CancelableNodeEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal node As UltraTreeNode)
            TreeNode = node
        End Sub

        Public ReadOnly Property TreeNode As UltraTreeNode
    End Class

    Public Class SelectEventArgs
        Inherits EventArgs

        Public Sub New(ByVal newSelections As SelectedNodesCollection)
            Me.NewSelections = newSelections
        End Sub

        Public ReadOnly Property NewSelections As SelectedNodesCollection
    End Class

    Public Class UltraTree
        Inherits TreeView
        Implements ISupportInitialize

        Private _override As New Override
        Private _borderStyle As UIElementBorderStyle
        Private _appearance As Appearance
        Private ReadOnly _marked As New List(Of UltraTreeNode)

        Public Shadows Event AfterSelect As EventHandler(Of SelectEventArgs)
        Public Shadows Event BeforeExpand As EventHandler(Of CancelableNodeEventArgs)
        Public Shadows Event AfterExpand As EventHandler(Of NodeEventArgs)

        Public Sub New()
            HideSelection = False
        End Sub

        Public ReadOnly Property SelectedNodes As New SelectedNodesCollection
        Public ReadOnly Property ColumnSettings As New UltraTreeColumnSettings
        Public Property ImageTransparentColor As Color
        Public Property NodeConnectorColor As Color
        Public Property UseFlatMode As DefaultableBoolean

        Public Shadows ReadOnly Property Nodes As TreeNodesCollection
            Get
                Return New TreeNodesCollection(MyBase.Nodes)
            End Get
        End Property

        ''' <summary>The first node at the top of the tree.</summary>
        Public Shadows ReadOnly Property TopNode As UltraTreeNode
            Get
                Return If(MyBase.Nodes.Count = 0, Nothing, CType(MyBase.Nodes(0), UltraTreeNode))
            End Get
        End Property

        ''' <summary>The selected node; until one is selected, the first node is the active one.</summary>
        Public ReadOnly Property ActiveNode As UltraTreeNode
            Get
                Dim node As UltraTreeNode = TryCast(SelectedNode, UltraTreeNode)
                Return If(node IsNot Nothing AndAlso node.TreeView Is Me, node, TopNode)
            End Get
        End Property

        ''' <summary>The tree's override; its sort order is applied when it is set.</summary>
        Public Property Override As Override
            Get
                Return _override
            End Get
            Set(ByVal value As Override)
                _override = value
                Sorted = value.Sort = SortType.Ascending
            End Set
        End Property

        Public Property Appearance As Appearance
            Get
                Return _appearance
            End Get
            Set(ByVal value As Appearance)
                _appearance = value
                value.Attach(Me)
            End Set
        End Property

        Public Shadows Property BorderStyle As UIElementBorderStyle
            Get
                Return _borderStyle
            End Get
            Set(ByVal value As UIElementBorderStyle)
                _borderStyle = value
                MyBase.BorderStyle = If(value = UIElementBorderStyle.None, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Public Function GetNodeByKey(ByVal key As String) As UltraTreeNode
            Dim found As TreeNode() = MyBase.Nodes.Find(key, True)
            Return If(found.Length = 0, Nothing, CType(found(0), UltraTreeNode))
        End Function

        ''' <summary>The key of an image in the tree's image list, added there the first time.</summary>
        Friend Function ImageKeyOf(ByVal image As Image) As String
            If ImageList Is Nothing Then ImageList = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}
            Dim key As String = "image" & Runtime.CompilerServices.RuntimeHelpers.GetHashCode(image)
            If Not ImageList.Images.ContainsKey(key) Then ImageList.Images.Add(key, image)
            Return key
        End Function

        Protected Overrides Sub OnBeforeExpand(ByVal e As TreeViewCancelEventArgs)
            MyBase.OnBeforeExpand(e)
            Dim args As New CancelableNodeEventArgs(CType(e.Node, UltraTreeNode))
            RaiseEvent BeforeExpand(Me, args)
            e.Cancel = args.Cancel
        End Sub

        Protected Overrides Sub OnAfterExpand(ByVal e As TreeViewEventArgs)
            MyBase.OnAfterExpand(e)
            RaiseEvent AfterExpand(Me, New NodeEventArgs(CType(e.Node, UltraTreeNode)))
        End Sub

        ''' <summary>Ctrl+click adds or drops a node where the override allows extended selection;
        ''' any other selection replaces the selected nodes.</summary>
        Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            Dim node As UltraTreeNode = TryCast(e.Node, UltraTreeNode)
            If _override.SelectionType = SelectType.Extended AndAlso (ModifierKeys And Keys.Control) = Keys.Control Then
                If SelectedNodes.Contains(node) Then SelectedNodes.Remove(node) Else SelectedNodes.Add(node)
            Else
                SelectedNodes.Clear()
                If node IsNot Nothing Then SelectedNodes.Add(node)
            End If
            For Each n As UltraTreeNode In _marked
                n.BackColor = Color.Empty : n.ForeColor = Color.Empty
            Next
            _marked.Clear()
            For Each n As UltraTreeNode In SelectedNodes
                If n Is SelectedNode Then Continue For
                n.BackColor = SystemColors.Highlight : n.ForeColor = SystemColors.HighlightText
                _marked.Add(n)
            Next
            Dim selections As New SelectedNodesCollection
            For Each n As UltraTreeNode In SelectedNodes
                selections.Add(n)
            Next
            RaiseEvent AfterSelect(Me, New SelectEventArgs(selections))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
