' Stand-in for Infragistics.Win.UltraWinListView (NetAdvantage WinForms list view), on the Windows
' Forms list view in details view: a main column and keyed sub-item columns, items with a value,
' keyed sub-items and an image, and the selection and activation events the forms handle.
Namespace Infragistics.Win.UltraWinListView

    Public Enum Sorting
        None = 0
        Ascending
        Descending
    End Enum

    Public Enum UltraListViewStyle
        Details = 0
        List
        Icons
        Tiles
    End Enum

    Public Enum TextAreaAlignment
        [Default] = 0
        Centered
    End Enum

    ''' <summary>A column of the list view, shown by a column header.</summary>
    Public Class UltraListViewColumnBase
        Friend ReadOnly Header As New ColumnHeader With {.Width = 120}

        Public Property Key As String
        Public Property DataType As Type
        Public Property HeaderAppearance As Appearance

        Public Property Text As String
            Get
                Return Header.Text
            End Get
            Set(ByVal value As String)
                Header.Text = value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return Header.Width
            End Get
            Set(ByVal value As Integer)
                Header.Width = value
            End Set
        End Property
    End Class

    Public Class UltraListViewSubItemColumn
        Inherits UltraListViewColumnBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub
    End Class

    Public Class UltraListViewMainColumn
        Inherits UltraListViewColumnBase

        Private ReadOnly _owner As UltraListView
        Private _sorting As Sorting

        Friend Sub New(ByVal owner As UltraListView)
            _owner = owner
        End Sub

        Public Property ShowSortIndicators As DefaultableBoolean

        ''' <summary>The order of the items by their value.</summary>
        Public Property Sorting As Sorting
            Get
                Return _sorting
            End Get
            Set(ByVal value As Sorting)
                _sorting = value
                _owner.Sorting = If(value = Sorting.Ascending, SortOrder.Ascending, If(value = Sorting.Descending, SortOrder.Descending, SortOrder.None))
            End Set
        End Property
    End Class

    Public Class UltraListViewSubItemColumnsCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraListViewSubItemColumn)

        Private ReadOnly _owner As UltraListView

        Friend Sub New(ByVal owner As UltraListView)
            _owner = owner
        End Sub

        Public Sub AddRange(ByVal columns As UltraListViewSubItemColumn())
            For Each column As UltraListViewSubItemColumn In columns
                Add(column)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As UltraListViewSubItemColumn)
            MyBase.InsertItem(index, item)
            _owner.Columns.Insert(index + 1, item.Header)
        End Sub
    End Class

    Public Class UltraListViewSubItem
        Private _value As Object

        Friend Owner As UltraListViewItem

        Public Property Tag As Object

        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
                If Owner IsNot Nothing Then Owner.ShowSubItems()
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return If(_value Is Nothing, "", _value.ToString)
        End Function
    End Class

    ''' <summary>The sub-items of an item, by index or by the key of their column.</summary>
    Public Class UltraListViewSubItemsCollection
        Implements IEnumerable

        Private ReadOnly _item As UltraListViewItem
        Friend ReadOnly List As New List(Of UltraListViewSubItem)

        Friend Sub New(ByVal item As UltraListViewItem)
            _item = item
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraListViewSubItem
            Get
                While List.Count <= index
                    List.Add(New UltraListViewSubItem With {.Owner = _item})
                End While
                Return List(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraListViewSubItem
            Get
                Dim view As UltraListView = TryCast(_item.ListView, UltraListView)
                If view Is Nothing Then Throw New InvalidOperationException("The item is in no list view, so it has no column '" & key & "'.")
                For i As Integer = 0 To view.SubItemColumns.Count - 1
                    If String.Equals(view.SubItemColumns(i).Key, key, StringComparison.OrdinalIgnoreCase) Then Return Item(i)
                Next
                Throw New ArgumentException("No sub-item column has the key '" & key & "'.")
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class UltraListViewItem
        Inherits ListViewItem

        Private _value As Object
        Private WithEvents _appearance As New Appearance

        Public Sub New()
            SubItems = New UltraListViewSubItemsCollection(Me)
        End Sub

        Public Sub New(ByVal value As Object, ByVal subItems As UltraListViewSubItem())
            Me.New()
            Me.Value = value
            If subItems IsNot Nothing Then
                For Each subItem As UltraListViewSubItem In subItems
                    subItem.Owner = Me
                    Me.SubItems.List.Add(subItem)
                Next
            End If
            ShowSubItems()
        End Sub

        Public Shadows ReadOnly Property SubItems As UltraListViewSubItemsCollection

        Public Property Key As String
            Get
                Return Name
            End Get
            Set(ByVal value As String)
                Name = value
            End Set
        End Property

        ''' <summary>The value of the main column; its text is the item's text.</summary>
        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
                Text = If(value Is Nothing, "", value.ToString)
            End Set
        End Property

        Public ReadOnly Property Appearance As Appearance
            Get
                Return _appearance
            End Get
        End Property

        Private Sub AppearanceChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _appearance.Changed
            ShowImage()
        End Sub

        ''' <summary>Writes the sub-items' values into the list view item's cells.</summary>
        Friend Sub ShowSubItems()
            While MyBase.SubItems.Count <= SubItems.Count
                MyBase.SubItems.Add("")
            End While
            For i As Integer = 0 To SubItems.Count - 1
                MyBase.SubItems(i + 1).Text = SubItems.List(i).ToString
            Next
        End Sub

        ''' <summary>Shows the item's image, or the list view's default one.</summary>
        Friend Sub ShowImage()
            Dim view As UltraListView = TryCast(ListView, UltraListView)
            If view Is Nothing Then Return
            Dim img As Image = If(TryCast(_appearance.Image, Image), view.ItemSettings.DefaultImage)
            If img IsNot Nothing Then ImageKey = view.ImageKeyOf(img)
        End Sub
    End Class

    ''' <summary>The items of a list view, as UltraListViewItems.</summary>
    Public Class UltraListViewItemsCollection
        Implements IEnumerable

        Private ReadOnly _items As ListView.ListViewItemCollection

        Friend Sub New(ByVal items As ListView.ListViewItemCollection)
            _items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraListViewItem
            Get
                Return CType(_items(index), UltraListViewItem)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraListViewItem
            Get
                Return CType(_items(key), UltraListViewItem)
            End Get
        End Property

        Public Function Add(ByVal item As UltraListViewItem) As UltraListViewItem
            _items.Add(item)
            item.ShowSubItems()
            item.ShowImage()
            Return item
        End Function

        Public Function Add(ByVal key As String) As UltraListViewItem
            Return Add(key, key)
        End Function

        Public Function Add(ByVal key As String, ByVal value As Object) As UltraListViewItem
            Dim item As New UltraListViewItem(value, Nothing)
            item.Key = key
            Return Add(item)
        End Function

        Public Sub AddRange(ByVal items As UltraListViewItem())
            For Each item As UltraListViewItem In items
                Add(item)
            Next
        End Sub

        Public Sub Remove(ByVal item As UltraListViewItem)
            _items.Remove(item)
        End Sub

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The selected items; adding an item selects it, clearing selects none.</summary>
    Public Class UltraListViewSelectedItemsCollection
        Implements IEnumerable

        Private ReadOnly _view As ListView

        Friend Sub New(ByVal view As ListView)
            _view = view
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _view.SelectedItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraListViewItem
            Get
                Return CType(_view.SelectedItems(index), UltraListViewItem)
            End Get
        End Property

        Public Sub Add(ByVal item As UltraListViewItem)
            item.Selected = True
        End Sub

        Public Sub Clear()
            _view.SelectedItems.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _view.SelectedItems.GetEnumerator()
        End Function
    End Class

    Public Class UltraListViewItemSettings
        Public Property DefaultImage As Image
        Public Property HotTracking As Boolean
    End Class

    Public Class UltraListViewDetailsSettings
        Private ReadOnly _owner As ListView

        Friend Sub New(ByVal owner As ListView)
            _owner = owner
        End Sub

        Public Property ColumnHeaderAppearance As Appearance
        Public Property ColumnHeaderBorderStyle As UIElementBorderStyle

        Public Property FullRowSelect As Boolean
            Get
                Return _owner.FullRowSelect
            End Get
            Set(ByVal value As Boolean)
                _owner.FullRowSelect = value
            End Set
        End Property
    End Class

    Public Class UltraListViewTilesSettings
        Public Property ItemSize As Size
        Public Property SubItemAppearance As Appearance
        Public Property SubItemsVisibleByDefault As Boolean
        Public Property TextAreaAlignment As TextAreaAlignment
    End Class

    Public Class ItemDoubleClickEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As UltraListViewItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As UltraListViewItem
    End Class

    Public Class ItemActivatedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As UltraListViewItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As UltraListViewItem
    End Class

    Public Class ItemSelectionChangedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal selectedItems As UltraListViewSelectedItemsCollection)
            Me.SelectedItems = selectedItems
        End Sub

        Public ReadOnly Property SelectedItems As UltraListViewSelectedItemsCollection
    End Class

    Public Class UltraListView
        Inherits ListView
        Implements ISupportInitialize

        Private _view As UltraListViewStyle
        Private _borderStyle As UIElementBorderStyle

        Public Event ItemDoubleClick As EventHandler(Of ItemDoubleClickEventArgs)
        Public Event ItemActivated As EventHandler(Of ItemActivatedEventArgs)
        Public Shadows Event ItemSelectionChanged As EventHandler(Of ItemSelectionChangedEventArgs)

        Public Sub New()
            MyBase.View = System.Windows.Forms.View.Details
            FullRowSelect = True
            HideSelection = False
            MainColumn = New UltraListViewMainColumn(Me)
            Columns.Add(MainColumn.Header)
            SubItemColumns = New UltraListViewSubItemColumnsCollection(Me)
            Items = New UltraListViewItemsCollection(MyBase.Items)
            SelectedItems = New UltraListViewSelectedItemsCollection(Me)
            ViewSettingsDetails = New UltraListViewDetailsSettings(Me)
        End Sub

        Public ReadOnly Property MainColumn As UltraListViewMainColumn
        Public ReadOnly Property SubItemColumns As UltraListViewSubItemColumnsCollection
        Public Shadows ReadOnly Property Items As UltraListViewItemsCollection
        Public Shadows ReadOnly Property SelectedItems As UltraListViewSelectedItemsCollection
        Public ReadOnly Property ItemSettings As New UltraListViewItemSettings
        Public ReadOnly Property ViewSettingsDetails As UltraListViewDetailsSettings
        Public ReadOnly Property ViewSettingsTiles As New UltraListViewTilesSettings
        Public ReadOnly Property ScrollBarLook As New UltraWinScrollBar.ScrollBarLook

        Public Shadows Property View As UltraListViewStyle
            Get
                Return _view
            End Get
            Set(ByVal value As UltraListViewStyle)
                _view = value
                MyBase.View = If(value = UltraListViewStyle.List, System.Windows.Forms.View.List,
                                 If(value = UltraListViewStyle.Icons, System.Windows.Forms.View.LargeIcon,
                                 If(value = UltraListViewStyle.Tiles, System.Windows.Forms.View.Tile, System.Windows.Forms.View.Details)))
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

        Public Function ItemFromPoint(ByVal point As Point) As UltraListViewItem
            Return TryCast(GetItemAt(point.X, point.Y), UltraListViewItem)
        End Function

        ''' <summary>The key of an image in the small image list, added there the first time.</summary>
        Friend Function ImageKeyOf(ByVal image As Image) As String
            If SmallImageList Is Nothing Then SmallImageList = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit}
            Dim key As String = "image" & Runtime.CompilerServices.RuntimeHelpers.GetHashCode(image)
            If Not SmallImageList.Images.ContainsKey(key) Then SmallImageList.Images.Add(key, image)
            Return key
        End Function

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent ItemSelectionChanged(Me, New ItemSelectionChangedEventArgs(SelectedItems))
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim item As UltraListViewItem = ItemFromPoint(e.Location)
            If item IsNot Nothing Then RaiseEvent ItemDoubleClick(Me, New ItemDoubleClickEventArgs(item))
        End Sub

        Protected Overrides Sub OnItemActivate(ByVal e As EventArgs)
            MyBase.OnItemActivate(e)
            Dim item As UltraListViewItem = TryCast(FocusedItem, UltraListViewItem)
            If item IsNot Nothing Then RaiseEvent ItemActivated(Me, New ItemActivatedEventArgs(item))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
