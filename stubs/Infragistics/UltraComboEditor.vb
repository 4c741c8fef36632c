' Stand-in for Infragistics.Win.UltraWinEditors.UltraComboEditor: a Windows Forms combo box whose
' items are value list items, with the value of the selected one.
Namespace Infragistics.Win.UltraWinEditors

    ''' <summary>The items of a combo editor, kept in the combo box's own list.</summary>
    Public Class ValueListItemsCollection
        Implements IEnumerable

        Private ReadOnly _items As ComboBox.ObjectCollection

        Friend Sub New(ByVal items As ComboBox.ObjectCollection)
            _items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ValueListItem
            Get
                Return CType(_items(index), ValueListItem)
            End Get
        End Property

        Public Function Add(ByVal item As ValueListItem) As ValueListItem
            _items.Add(item)
            Return item
        End Function

        Public Function Add(ByVal dataValue As Object) As ValueListItem
            Return Add(New ValueListItem(dataValue))
        End Function

        Public Sub AddRange(ByVal items As ValueListItem())
            _items.AddRange(items)
        End Sub

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class UltraComboEditor
        Inherits ComboBox
        Implements ISupportInitialize

        Private _appearance As Appearance
        Private _dropDownStyle As DropDownStyle
        Private _readOnly As Boolean

        Public Event SelectionChanged As EventHandler

        Public Sub New()
            Items = New ValueListItemsCollection(MyBase.Items)
        End Sub

        Public Shadows ReadOnly Property Items As ValueListItemsCollection
        Public Property AlwaysInEditMode As Boolean
        Public Property BorderStyle As UIElementBorderStyle
        Public Property ButtonStyle As UIElementButtonStyle
        Public Property DisplayStyle As EmbeddableElementDisplayStyle
        Public Property DropDownButtonDisplayStyle As ButtonDisplayStyle
        Public Property UseFlatMode As DefaultableBoolean
        Public Property UseOsThemes As DefaultableBoolean

        Public Property DropDownListWidth As Integer
            Get
                Return DropDownWidth
            End Get
            Set(ByVal value As Integer)
                If value > 0 Then DropDownWidth = value
            End Set
        End Property

        Public Shadows Property SelectedItem As ValueListItem
            Get
                Return TryCast(MyBase.SelectedItem, ValueListItem)
            End Get
            Set(ByVal value As ValueListItem)
                MyBase.SelectedItem = value
            End Set
        End Property

        ''' <summary>The selected item's value, or the typed text; setting it selects the item that holds it.</summary>
        Public Property Value As Object
            Get
                If SelectedItem IsNot Nothing Then Return SelectedItem.DataValue
                Return Text
            End Get
            Set(ByVal value As Object)
                For Each item As ValueListItem In Items
                    If Object.Equals(item.DataValue, value) Then SelectedItem = item : Return
                Next
                SelectedIndex = -1
                Text = If(value Is Nothing, "", value.ToString)
            End Set
        End Property

        Public Shadows Property DropDownStyle As DropDownStyle
            Get
                Return _dropDownStyle
            End Get
            Set(ByVal value As DropDownStyle)
                _dropDownStyle = value
                MyBase.DropDownStyle = If(value = DropDownStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        ''' <summary>A read-only editor shows its value and cannot be changed.</summary>
        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Boolean)
                _readOnly = value
                Enabled = Not value
            End Set
        End Property

        Public Property Appearance As Appearance
            Get
                If _appearance Is Nothing Then Me.Appearance = New Appearance
                Return _appearance
            End Get
            Set(ByVal value As Appearance)
                _appearance = value
                value.Attach(Me)
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectionChanged(Me, e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
