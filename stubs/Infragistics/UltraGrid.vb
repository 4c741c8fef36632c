' Stand-in for Infragistics.Win.UltraWinGrid (NetAdvantage WinForms grid), on the Windows Forms
' data grid view: it shows the rows of its data source with the band's columns (captions, widths,
' hidden columns, order), selects rows, sorts by a header click, gives each row the look its
' InitializeRow handler sets, shows value-based cell images, and offers a column chooser from the
' row selector header.
Namespace Infragistics.Win.UltraWinGrid

    Public Enum AllowAddNew
        [Default] = 0
        No
        Yes
    End Enum

    Public Enum AllowRowSummaries
        [Default] = 0
        [False]
        [True]
    End Enum

    Public Enum CellClickAction
        [Default] = 0
        EditAndSelectText
        RowSelect
    End Enum

    Public Enum ColumnAutoSizeMode
        [Default] = 0
        None
        VisibleRows
        AllRowsInBand
    End Enum

    Public Enum ExcludeFromColumnChooser
        [Default] = 0
        [False]
        [True]
    End Enum

    Public Enum GroupByMode
        [Default] = 0
        DataValue
        Raw
    End Enum

    Public Enum GroupByRowInitialExpansionState
        [Default] = 0
        Collapsed
        Expanded
    End Enum

    Public Enum HeaderClickAction
        [Default] = 0
        SortSingle
        SortMulti
        [Select]
    End Enum

    Public Enum RowConnectorStyle
        [Default] = 0
        None
        Solid
    End Enum

    Public Enum RowFilterAction
        [Default] = 0
        HideFilteredOutRows
    End Enum

    Public Enum RowSelectorHeaderStyle
        [Default] = 0
        None
        ColumnChooserButton
    End Enum

    Public Enum RowSizing
        [Default] = 0
        Fixed
        AutoFixed
    End Enum

    Public Enum ScrollBounds
        [Default] = 0
        ScrollToLastItem
        ScrollToFill
    End Enum

    Public Enum ScrollStyle
        [Default] = 0
        Deferred
        Immediate
    End Enum

    Public Enum SelectType
        [Default] = 0
        None
        [Single]
        Extended
    End Enum

    Public Enum SortComparisonType
        [Default] = 0
        [String]
    End Enum

    Public Enum SortIndicator
        None = 0
        Ascending
        Descending
        Disabled
    End Enum

    Public Enum TabNavigation
        NextCell = 0
        NextControl
        NextControlOnLastCell
    End Enum

    Public Enum TipStyle
        [Default] = 0
        Show
        Hide
    End Enum

    Public Enum ViewStyle
        [Default] = 0
        SingleBand
        MultiBand
    End Enum

    Public Enum ViewStyleBand
        [Default] = 0
        Vertical
        OutlookGroupBy
    End Enum

    ''' <summary>The header of a column: its caption and place.</summary>
    Public Class ColumnHeader
        Private ReadOnly _column As UltraGridColumn
        Private _caption As String
        Private _visiblePosition As Integer = -1

        Friend Sub New(ByVal column As UltraGridColumn)
            _column = column
        End Sub

        Public Property Appearance As Appearance
        Public Property Fixed As Boolean

        ''' <summary>The caption shown; the column's key when none is set.</summary>
        Public Property Caption As String
            Get
                Return If(_caption, _column.Key)
            End Get
            Set(ByVal value As String)
                _caption = value
                _column.Show()
            End Set
        End Property

        Public Property VisiblePosition As Integer
            Get
                Return _visiblePosition
            End Get
            Set(ByVal value As Integer)
                _visiblePosition = value
                _column.Show()
            End Set
        End Property
    End Class

    Public Class UltraGridColumn
        Private _hidden As Boolean
        Private _width As Integer
        Private _cellAppearance As Appearance

        Friend Grid As UltraGrid

        Public Sub New(ByVal key As String)
            Me.Key = key
            Header = New ColumnHeader(Me)
        End Sub

        Public Sub New(ByVal key As String, ByVal visiblePosition As Integer, ByVal valueList As Object, ByVal sortIndex As Integer, ByVal sortIndicator As SortIndicator, ByVal hidden As Boolean)
            Me.New(key)
            Header.VisiblePosition = visiblePosition
            Me.SortIndicator = sortIndicator
            _hidden = hidden
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Header As ColumnHeader
        Public Property Tag As Object
        Public Property SortIndicator As SortIndicator
        Public Property ValueBasedAppearance As ConditionValueAppearance
        Public Property AllowRowFiltering As DefaultableBoolean
        Public Property AutoSizeMode As ColumnAutoSizeMode
        Public Property ExcludeFromColumnChooser As ExcludeFromColumnChooser
        Public Property GroupByMode As GroupByMode
        Public Property SortComparisonType As SortComparisonType
        Public Property LockedWidth As Boolean
        Public Property MinWidth As Integer
        Public Property MaxWidth As Integer
        Public Property Format As String

        Public Property CellAppearance As Appearance
            Get
                If _cellAppearance Is Nothing Then _cellAppearance = New Appearance
                Return _cellAppearance
            End Get
            Set(ByVal value As Appearance)
                _cellAppearance = value
            End Set
        End Property

        Public Property Hidden As Boolean
            Get
                Return _hidden
            End Get
            Set(ByVal value As Boolean)
                _hidden = value
                Show()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Dim c As DataGridViewColumn = GridColumn
                Return If(c Is Nothing, _width, c.Width)
            End Get
            Set(ByVal value As Integer)
                _width = value
                Show()
            End Set
        End Property

        ''' <summary>True when the grid's data source has a column of this key.</summary>
        Public ReadOnly Property IsBound As Boolean
            Get
                ' The grid makes its own columns only once it is shown; the data source has them from the start.
                Return GridColumn IsNot Nothing OrElse (Grid IsNot Nothing AndAlso Grid.Source IsNot Nothing AndAlso Grid.Source.Band.Columns(Key) IsNot Nothing)
            End Get
        End Property

        Friend ReadOnly Property GridColumn As DataGridViewColumn
            Get
                If Grid Is Nothing OrElse Not Grid.Columns.Contains(Key) Then Return Nothing
                Return Grid.Columns(Key)
            End Get
        End Property

        ''' <summary>Gives the grid's column this column's caption, width, place and visibility.</summary>
        Friend Sub Show()
            Dim c As DataGridViewColumn = GridColumn
            If c Is Nothing Then Return
            c.HeaderText = Header.Caption
            c.Visible = Not _hidden
            If MinWidth > 0 Then c.MinimumWidth = Math.Max(2, MinWidth)
            If _width > 0 Then c.Width = Math.Max(c.MinimumWidth, If(MaxWidth > 0, Math.Min(_width, MaxWidth), _width))
            If LockedWidth Then c.Resizable = DataGridViewTriState.False
            If Not String.IsNullOrEmpty(Format) Then c.DefaultCellStyle.Format = Format
            If Header.VisiblePosition >= 0 AndAlso Header.VisiblePosition < Grid.Columns.Count Then c.DisplayIndex = Header.VisiblePosition
        End Sub
    End Class

    ''' <summary>Walks the columns of a band.</summary>
    Public Class ColumnEnumerator
        Implements IEnumerator

        Private ReadOnly _columns As List(Of UltraGridColumn)
        Private _index As Integer = -1

        Friend Sub New(ByVal columns As List(Of UltraGridColumn))
            _columns = columns
        End Sub

        Public ReadOnly Property Current As UltraGridColumn
            Get
                Return _columns(_index)
            End Get
        End Property

        Private ReadOnly Property CurrentObject As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            _index += 1
            Return _index < _columns.Count
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            _index = -1
        End Sub
    End Class

    Public Class ColumnsCollection
        Implements IEnumerable

        Private ReadOnly _band As UltraGridBand
        Friend ReadOnly List As New List(Of UltraGridColumn)

        Friend Sub New(ByVal band As UltraGridBand)
            _band = band
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridColumn
            Get
                Return List(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraGridColumn
            Get
                Return List.Find(Function(c) String.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Sub AddRange(ByVal columns As Object())
            For Each column As UltraGridColumn In columns
                column.Grid = _band.Grid
                List.Add(column)
            Next
        End Sub

        Public Function GetEnumerator() As ColumnEnumerator
            Return New ColumnEnumerator(List)
        End Function

        Private Function GetObjectEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class UltraGridBand
        Private _grid As UltraGrid

        Public Sub New(ByVal key As String, ByVal parentIndex As Integer)
            Me.Key = key
            Columns = New ColumnsCollection(Me)
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Columns As ColumnsCollection
        Public Property AutoPreviewField As String
        Public Property AutoPreviewIndentation As Integer
        Public Property AutoPreviewMaxLines As Integer

        Friend Property Grid As UltraGrid
            Get
                Return _grid
            End Get
            Set(ByVal value As UltraGrid)
                _grid = value
                For Each column As UltraGridColumn In Columns.List
                    column.Grid = value
                Next
            End Set
        End Property
    End Class

    Public Class BandsCollection
        Inherits System.Collections.ObjectModel.Collection(Of UltraGridBand)

        Private ReadOnly _grid As UltraGrid

        Friend Sub New(ByVal grid As UltraGrid)
            _grid = grid
        End Sub

        ''' <summary>The band at an index; a grid whose layout names no band gets one for its data.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As UltraGridBand
            Get
                If index = 0 AndAlso Count = 0 Then Add(New UltraGridBand("Band 0", -1))
                Return MyBase.Item(index)
            End Get
        End Property

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As UltraGridBand)
            MyBase.InsertItem(index, item)
            item.Grid = _grid
        End Sub
    End Class

    Public Class GroupByBox
        Public Property Hidden As Boolean
        Public Property Appearance As Appearance
        Public Property PromptAppearance As Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property ButtonBorderStyle As UIElementBorderStyle
    End Class

    Public Class AddNewBox
        Public Property Appearance As Appearance
        Public Property ButtonAppearance As Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property ButtonConnectorColor As Color
        Public Property ButtonStyle As UIElementButtonStyle
    End Class

    ''' <summary>The grid-wide settings; row selection, editing and deleting act on the grid.</summary>
    Public Class UltraGridOverride
        Private ReadOnly _grid As DataGridView
        Private _selectTypeRow As SelectType
        Private _allowUpdate, _allowDelete, _rowSelectors As DefaultableBoolean

        Friend Sub New(ByVal grid As DataGridView)
            _grid = grid
        End Sub

        Public Property AllowAddNew As AllowAddNew
        Public Property AllowGroupBy As DefaultableBoolean
        Public Property AllowRowFiltering As DefaultableBoolean
        Public Property AllowRowSummaries As AllowRowSummaries
        Public Property BorderStyleCell As UIElementBorderStyle
        Public Property BorderStyleRow As UIElementBorderStyle
        Public Property BorderStyleRowSelector As UIElementBorderStyle
        Public Property ButtonStyle As UIElementButtonStyle
        Public Property CardAreaAppearance As Appearance
        Public Property CellAppearance As Appearance
        Public Property CellButtonAppearance As Appearance
        Public Property CellClickAction As CellClickAction
        Public Property CellMultiLine As DefaultableBoolean
        Public Property CellPadding As Integer
        Public Property ColumnAutoSizeMode As ColumnAutoSizeMode
        Public Property FilterCellAppearance As Appearance
        Public Property FilterClearButtonAppearance As Appearance
        Public Property FilterRowAppearance As Appearance
        Public Property FilterRowPrompt As String
        Public Property FilterRowPromptAppearance As Appearance
        Public Property GroupByColumnHeaderAppearance As Appearance
        Public Property GroupByRowAppearance As Appearance
        Public Property GroupByRowInitialExpansionState As GroupByRowInitialExpansionState
        Public Property HeaderAppearance As Appearance
        Public Property HeaderClickAction As HeaderClickAction
        Public Property HotTrackHeaderAppearance As Appearance
        Public Property HotTrackRowAppearance As Appearance
        Public Property RowFilterAction As RowFilterAction
        Public Property RowPreviewAppearance As Appearance
        Public Property RowSelectorHeaderAppearance As Appearance
        Public Property RowSelectorHeaderStyle As RowSelectorHeaderStyle
        Public Property RowSizing As RowSizing
        Public Property RowSpacingAfter As Integer
        Public Property RowSpacingBefore As Integer
        Public Property SelectTypeCell As SelectType
        Public Property SelectTypeCol As SelectType
        Public Property SelectTypeGroupByRow As SelectType
        Public Property SelectedCellAppearance As Appearance
        Public Property SelectedRowAppearance As Appearance
        Public Property TipStyleCell As TipStyle
        Public Property RowAppearance As New Appearance
        Public Property RowSelectorAppearance As New Appearance

        ''' <summary>Extended selects many rows, Single one, None none.</summary>
        Public Property SelectTypeRow As SelectType
            Get
                Return _selectTypeRow
            End Get
            Set(ByVal value As SelectType)
                _selectTypeRow = value
                If _grid IsNot Nothing Then _grid.MultiSelect = value <> SelectType.Single
            End Set
        End Property

        Public Property AllowUpdate As DefaultableBoolean
            Get
                Return _allowUpdate
            End Get
            Set(ByVal value As DefaultableBoolean)
                _allowUpdate = value
                If _grid IsNot Nothing Then _grid.ReadOnly = value = DefaultableBoolean.False
            End Set
        End Property

        Public Property AllowDelete As DefaultableBoolean
            Get
                Return _allowDelete
            End Get
            Set(ByVal value As DefaultableBoolean)
                _allowDelete = value
                If _grid IsNot Nothing Then _grid.AllowUserToDeleteRows = value = DefaultableBoolean.True
            End Set
        End Property

        Public Property RowSelectors As DefaultableBoolean
            Get
                Return _rowSelectors
            End Get
            Set(ByVal value As DefaultableBoolean)
                _rowSelectors = value
                If _grid IsNot Nothing Then _grid.RowHeadersVisible = value <> DefaultableBoolean.False
            End Set
        End Property
    End Class

    Public Class UltraGridLayout
        Friend Sub New(ByVal grid As UltraGrid)
            Bands = New BandsCollection(grid)
            Override = New UltraGridOverride(grid)
        End Sub

        Public ReadOnly Property Bands As BandsCollection
        Public ReadOnly Property Override As UltraGridOverride
        Public ReadOnly Property GroupByBox As New GroupByBox
        Public ReadOnly Property AddNewBox As New AddNewBox
        Public Property Appearance As Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property BorderStyleCaption As UIElementBorderStyle
        Public Property CaptionAppearance As Appearance
        Public Property CaptionVisible As DefaultableBoolean
        Public Property ColumnChooserEnabled As DefaultableBoolean
        Public Property FixedHeaderOffImage As Image
        Public Property FixedHeaderOnImage As Image
        Public Property FixedRowOffImage As Image
        Public Property FixedRowOnImage As Image
        Public Property RowConnectorStyle As RowConnectorStyle
        Public Property ScrollBarLook As UltraWinScrollBar.ScrollBarLook
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle
        Public Property TabNavigation As TabNavigation
        Public Property ViewStyle As ViewStyle
        Public Property ViewStyleBand As ViewStyleBand

        ''' <summary>The bands the designer lays out.</summary>
        Public ReadOnly Property BandsSerializer As BandsCollection
            Get
                Return Bands
            End Get
        End Property
    End Class

    Public Class UltraGridCell
        Private ReadOnly _row As DataGridViewRow
        Private ReadOnly _key As String

        Friend Sub New(ByVal row As DataGridViewRow, ByVal key As String)
            _row = row
            _key = key
        End Sub

        Public Property Value As Object
            Get
                Return _row.Cells(_key).Value
            End Get
            Set(ByVal value As Object)
                _row.Cells(_key).Value = value
            End Set
        End Property
    End Class

    Public Class CellsCollection
        Private ReadOnly _row As DataGridViewRow

        Friend Sub New(ByVal row As DataGridViewRow)
            _row = row
        End Sub

        ''' <summary>The cell of a column key, in any letter case.</summary>
        Default Public ReadOnly Property Item(ByVal key As String) As UltraGridCell
            Get
                Return New UltraGridCell(_row, _row.DataGridView.Columns.Cast(Of DataGridViewColumn).First(Function(c) String.Equals(c.Name, key, StringComparison.OrdinalIgnoreCase)).Name)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridCell
            Get
                Return New UltraGridCell(_row, _row.DataGridView.Columns(index).Name)
            End Get
        End Property
    End Class

    ''' <summary>A row of the grid; its list object is the data source row behind it.</summary>
    Public Class UltraGridRow
        Friend ReadOnly Row As DataGridViewRow

        Friend Sub New(ByVal row As DataGridViewRow)
            Me.Row = row
            Cells = New CellsCollection(row)
        End Sub

        Public ReadOnly Property Cells As CellsCollection
        Public ReadOnly Property Appearance As New Appearance

        Public ReadOnly Property Index As Integer
            Get
                Return Row.Index
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return Row.Selected
            End Get
            Set(ByVal value As Boolean)
                Row.Selected = value
            End Set
        End Property

        Public ReadOnly Property ListObject As Object
            Get
                Dim view As DataRowView = TryCast(Row.DataBoundItem, DataRowView)
                Dim grid As UltraGrid = TryCast(Row.DataGridView, UltraGrid)
                If view IsNot Nothing AndAlso grid IsNot Nothing AndAlso grid.Source IsNot Nothing Then Return grid.Source.RowOf(view.Row)
                Return Row.DataBoundItem
            End Get
        End Property

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is UltraGridRow AndAlso CType(obj, UltraGridRow).Row Is Row
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Row.GetHashCode()
        End Function
    End Class

    Public Class RowsCollection
        Implements IEnumerable

        Private ReadOnly _grid As DataGridView

        Friend Sub New(ByVal grid As DataGridView)
            _grid = grid
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _grid.Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridRow
            Get
                Return New UltraGridRow(_grid.Rows(index))
            End Get
        End Property

        ''' <summary>Every data row; this grid shows no group rows.</summary>
        Public Function GetAllNonGroupByRows() As UltraGridRow()
            Dim rows As New List(Of UltraGridRow)
            For Each row As DataGridViewRow In _grid.Rows
                rows.Add(New UltraGridRow(row))
            Next
            Return rows.ToArray
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetAllNonGroupByRows().GetEnumerator()
        End Function
    End Class

    Public Class SelectedRowsCollection
        Implements IEnumerable

        Private ReadOnly _grid As DataGridView

        Friend Sub New(ByVal grid As DataGridView)
            _grid = grid
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _grid.SelectedRows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridRow
            Get
                Return New UltraGridRow(_grid.SelectedRows(index))
            End Get
        End Property

        Public Sub AddRange(ByVal rows As UltraGridRow())
            For Each row As UltraGridRow In rows
                row.Selected = True
            Next
        End Sub

        Public Sub Clear()
            _grid.ClearSelection()
        End Sub

        ''' <summary>The selected rows in the order they stand in the grid.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim rows As New List(Of UltraGridRow)
            For Each row As DataGridViewRow In _grid.SelectedRows
                rows.Add(New UltraGridRow(row))
            Next
            rows.Sort(Function(a, b) a.Index.CompareTo(b.Index))
            Return rows.GetEnumerator()
        End Function
    End Class

    Public Class Selected
        Friend Sub New(ByVal grid As DataGridView)
            Rows = New SelectedRowsCollection(grid)
        End Sub

        Public ReadOnly Property Rows As SelectedRowsCollection
    End Class

    Public Class RowEventArgs
        Inherits EventArgs

        Public Sub New(ByVal row As UltraGridRow)
            Me.Row = row
        End Sub

        Public ReadOnly Property Row As UltraGridRow
    End Class

    Public Class InitializeRowEventArgs
        Inherits RowEventArgs

        Public Sub New(ByVal row As UltraGridRow)
            MyBase.New(row)
        End Sub
    End Class

    Public Class DoubleClickRowEventArgs
        Inherits RowEventArgs

        Public Sub New(ByVal row As UltraGridRow)
            MyBase.New(row)
        End Sub
    End Class

    Public Class AfterSelectChangeEventArgs
        Inherits EventArgs
    End Class

    Public Class BandEventArgs
        Inherits EventArgs

        Public Sub New(ByVal band As UltraGridBand)
            Me.Band = band
        End Sub

        Public ReadOnly Property Band As UltraGridBand
    End Class

    ''' <summary>The list in a column chooser: a column is shown while it is checked.</summary>
    Public Class UltraGridColumnChooser
        Inherits CheckedListBox

        Public Sub New()
            CheckOnClick = True
            Dock = DockStyle.Fill
            DisplayLayout = New UltraGridLayout(Nothing)
        End Sub

        Public ReadOnly Property DisplayLayout As UltraGridLayout
    End Class

    ''' <summary>The dialog that shows or hides the columns of a band.</summary>
    Public Class ColumnChooserDialog
        Inherits Form

        Public Sub New(ByVal band As UltraGridBand)
            Text = "Columns"
            FormBorderStyle = FormBorderStyle.SizableToolWindow
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            Size = New Size(220, 320)
            ColumnChooserControl = New UltraGridColumnChooser
            Controls.Add(ColumnChooserControl)
            Dim shown As New List(Of UltraGridColumn)
            For Each column As UltraGridColumn In band.Columns.List
                If column.ExcludeFromColumnChooser = ExcludeFromColumnChooser.True Then Continue For
                shown.Add(column)
                ColumnChooserControl.Items.Add(column.Header.Caption, Not column.Hidden)
            Next
            AddHandler ColumnChooserControl.ItemCheck, Sub(sender, e) shown(e.Index).Hidden = e.NewValue <> CheckState.Checked
        End Sub

        Public ReadOnly Property ColumnChooserControl As UltraGridColumnChooser
    End Class

    Public Class BeforeColumnChooserDisplayedEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal dialog As ColumnChooserDialog)
            Me.Dialog = dialog
        End Sub

        Public ReadOnly Property Dialog As ColumnChooserDialog
    End Class

    Public Class UltraGrid
        Inherits DataGridView

        Private _dataSource As Object
        Private ReadOnly _rowLooks As New Dictionary(Of Integer, Appearance)

        Public Event InitializeRow As EventHandler(Of InitializeRowEventArgs)
        Public Event AfterRowInsert As EventHandler(Of RowEventArgs)
        Public Event AfterRowsDeleted As EventHandler
        Public Event AfterSelectChange As EventHandler(Of AfterSelectChangeEventArgs)
        Public Event AfterSortChange As EventHandler(Of BandEventArgs)
        Public Event DoubleClickRow As EventHandler(Of DoubleClickRowEventArgs)
        Public Event BeforeColumnChooserDisplayed As EventHandler(Of BeforeColumnChooserDisplayedEventArgs)

        Public Sub New()
            DisplayLayout = New UltraGridLayout(Me)
            Selected = New Selected(Me)
            Rows = New RowsCollection(Me)
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            Me.ReadOnly = True
            BackgroundColor = SystemColors.Window
        End Sub

        Public ReadOnly Property DisplayLayout As UltraGridLayout
        Public ReadOnly Property Selected As Selected
        Public Shadows ReadOnly Property Rows As RowsCollection
        Public Shadows Property DataMember As String
        Public Property UseOsThemes As DefaultableBoolean

        Friend ReadOnly Property Source As UltraWinDataSource.UltraDataSource
            Get
                Return TryCast(_dataSource, UltraWinDataSource.UltraDataSource)
            End Get
        End Property

        Public Shadows Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                _dataSource = value
                MyBase.DataSource = value
            End Set
        End Property

        Private Sub ShowColumns()
            If DisplayLayout.Bands.Count = 0 Then Return
            For Each column As UltraGridColumn In DisplayLayout.Bands(0).Columns.List
                column.Show()
            Next
        End Sub

        Protected Overrides Sub OnDataBindingComplete(ByVal e As DataGridViewBindingCompleteEventArgs)
            MyBase.OnDataBindingComplete(e)
            ShowColumns()
        End Sub

        ''' <summary>The grid starts with no row selected; the binding done as the handle is made
        ''' selects the first.</summary>
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            ClearSelection()
        End Sub

        Protected Overrides Sub OnColumnAdded(ByVal e As DataGridViewColumnEventArgs)
            MyBase.OnColumnAdded(e)
            If DisplayLayout.Bands.Count = 0 Then Return
            Dim column As UltraGridColumn = DisplayLayout.Bands(0).Columns(e.Column.Name)
            If column IsNot Nothing Then column.Show()
        End Sub

        ''' <summary>The look of a row as its InitializeRow handler sets it, asked afresh each time the row is painted.</summary>
        Private Function RowLook(ByVal rowIndex As Integer) As Appearance
            Dim look As Appearance = Nothing
            If Not _rowLooks.TryGetValue(rowIndex, look) Then
                Dim row As New UltraGridRow(MyBase.Rows(rowIndex))
                RaiseEvent InitializeRow(Me, New InitializeRowEventArgs(row))
                look = row.Appearance
                _rowLooks(rowIndex) = look
            End If
            Return look
        End Function

        Protected Overrides Sub OnRowPrePaint(ByVal e As DataGridViewRowPrePaintEventArgs)
            _rowLooks.Remove(e.RowIndex)
            MyBase.OnRowPrePaint(e)
        End Sub

        Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            If e.RowIndex < 0 Then Return
            Dim look As Appearance = RowLook(e.RowIndex)
            Dim fore As Color = If(look.ForeColor.IsEmpty, e.CellStyle.ForeColor, look.ForeColor)
            If look.AlphaLevel > 0 AndAlso look.AlphaLevel < 255 Then
                Dim back As Color = e.CellStyle.BackColor
                Dim a As Double = look.AlphaLevel / 255
                fore = Color.FromArgb(CInt(fore.R * a + back.R * (1 - a)), CInt(fore.G * a + back.G * (1 - a)), CInt(fore.B * a + back.B * (1 - a)))
            End If
            e.CellStyle.ForeColor = fore
            If Not look.BackColor.IsEmpty Then e.CellStyle.BackColor = look.BackColor
            e.CellStyle.Font = look.FontData.ToFont(e.CellStyle.Font)
        End Sub

        ''' <summary>A cell of a column with value-based looks shows the image its value calls for.</summary>
        Protected Overrides Sub OnCellPainting(ByVal e As DataGridViewCellPaintingEventArgs)
            MyBase.OnCellPainting(e)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse DisplayLayout.Bands.Count = 0 Then Return
            Dim column As UltraGridColumn = DisplayLayout.Bands(0).Columns(Columns(e.ColumnIndex).Name)
            If column Is Nothing OrElse column.ValueBasedAppearance Is Nothing Then Return
            Dim look As Appearance = column.ValueBasedAppearance.GetAppearance(e.Value)
            Dim img As Image = If(look Is Nothing, Nothing, TryCast(look.Image, Image))
            If img Is Nothing Then Return
            e.PaintBackground(e.ClipBounds, True)
            e.Graphics.DrawImage(img, e.CellBounds.X + (e.CellBounds.Width - img.Width) \ 2, e.CellBounds.Y + (e.CellBounds.Height - img.Height) \ 2, img.Width, img.Height)
            e.Handled = True
        End Sub

        Protected Overrides Sub OnSelectionChanged(ByVal e As EventArgs)
            MyBase.OnSelectionChanged(e)
            RaiseEvent AfterSelectChange(Me, New AfterSelectChangeEventArgs)
        End Sub

        ''' <summary>After a sort the sorted column shows its direction and the others none.</summary>
        Protected Overrides Sub OnSorted(ByVal e As EventArgs)
            MyBase.OnSorted(e)
            Dim band As UltraGridBand = DisplayLayout.Bands(0)
            For Each column As UltraGridColumn In band.Columns.List
                If SortedColumn IsNot Nothing AndAlso SortedColumn.Name = column.Key Then
                    column.SortIndicator = If(SortOrder = SortOrder.Descending, SortIndicator.Descending, SortIndicator.Ascending)
                Else
                    column.SortIndicator = SortIndicator.None
                End If
            Next
            RaiseEvent AfterSortChange(Me, New BandEventArgs(band))
        End Sub

        Protected Overrides Sub OnCellDoubleClick(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellDoubleClick(e)
            If e.RowIndex >= 0 Then RaiseEvent DoubleClickRow(Me, New DoubleClickRowEventArgs(Rows(e.RowIndex)))
        End Sub

        Protected Overrides Sub OnUserAddedRow(ByVal e As DataGridViewRowEventArgs)
            MyBase.OnUserAddedRow(e)
            RaiseEvent AfterRowInsert(Me, New RowEventArgs(New UltraGridRow(e.Row)))
        End Sub

        Protected Overrides Sub OnUserDeletedRow(ByVal e As DataGridViewRowEventArgs)
            MyBase.OnUserDeletedRow(e)
            RaiseEvent AfterRowsDeleted(Me, EventArgs.Empty)
        End Sub

        ''' <summary>A click on the row selector header opens the column chooser where the layout offers it.</summary>
        Protected Overrides Sub OnCellMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
            MyBase.OnCellMouseClick(e)
            If e.RowIndex = -1 AndAlso e.ColumnIndex = -1 AndAlso DisplayLayout.ColumnChooserEnabled = DefaultableBoolean.True AndAlso
               DisplayLayout.Override.RowSelectorHeaderStyle = RowSelectorHeaderStyle.ColumnChooserButton Then
                Dim dialog As New ColumnChooserDialog(DisplayLayout.Bands(0))
                Dim args As New BeforeColumnChooserDisplayedEventArgs(dialog)
                RaiseEvent BeforeColumnChooserDisplayed(Me, args)
                If args.Cancel Then dialog.Dispose() Else dialog.Show(FindForm())
            End If
        End Sub
    End Class

End Namespace
