' Stand-in for DevExpress.XtraGrid: a GridControl showing its MainView over DataSource, a tile
' view drawn by hand (WinExplorerView) and a read-only DataGridView (GridView). Only the members
' WebAssetVault calls.
Imports System.Collections
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Columns
    ''' <summary>
    ''' Imitates the parts of the DevExpress grid that are used: a GridControl panel holding one
    ''' MainView over a DataSource, a BaseView that keeps focus and selection with row handles equal
    ''' to list indexes, a WinExplorerView that paints wrapping tiles itself, and a GridView that
    ''' wraps a WinForms DataGridView. Setting DataSource, or a ListChanged event from a bound
    ''' IBindingList, calls the view's OnDataSourceChanged, which trims the selection, refocuses and
    ''' repaints. ListChanged raised on another thread is marshalled to the UI thread first. Unlike
    ''' DevExpress, there is no sorting, grouping or filtering here, so a row handle is always the
    ''' data source index.
    ''' </summary>
    Public Class GridColumn
        Public Property Caption As String = String.Empty
        Public Property FieldName As String = String.Empty
        Public Property Name As String = String.Empty
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
        Public Property Width As Integer = 75
        Public Property MinWidth As Integer
        Public Property MaxWidth As Integer
    End Class

    Public Class GridColumnCollection
        Inherits List(Of GridColumn)
    End Class
End Namespace

Namespace DevExpress.XtraGrid
    ''' <summary>Hosts its MainView, which shows the rows of DataSource.</summary>
    Public Class GridControl
        Inherits Panel
        Implements ISupportInitialize
        Private _dataSource As Object
        Private _mainView As BaseView

        Public ReadOnly Property ViewCollection As New List(Of BaseView)

        Public Sub New()
            DoubleBuffered = True
            SetStyle(ControlStyles.Selectable, True)
            TabStop = True
        End Sub

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                Dim oldList = TryCast(_dataSource, IBindingList)
                If oldList IsNot Nothing Then RemoveHandler oldList.ListChanged, AddressOf OnListChanged
                _dataSource = value
                Dim newList = TryCast(value, IBindingList)
                If newList IsNot Nothing Then AddHandler newList.ListChanged, AddressOf OnListChanged
                _mainView?.OnDataSourceChanged()
            End Set
        End Property

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                _mainView = value
                If value IsNot Nothing Then
                    value.GridControl = Me
                    value.Attach(Me)
                End If
            End Set
        End Property

        Friend ReadOnly Property Rows As IList
            Get
                ' Only an IList source yields rows here. A DataTable or another IListSource, which
                ' DevExpress binds through its list, counts as zero rows for focus, selection and
                ' tiles, even though GridView's inner DataGridView can still display it.
                Return TryCast(_dataSource, IList)
            End Get
        End Property

        ''' <summary>Rows may change on worker threads (thumbnails); the view is refreshed on the UI thread.</summary>
        Private Sub OnListChanged(sender As Object, e As ListChangedEventArgs)
            If InvokeRequired Then
                If IsHandleCreated Then BeginInvoke(New MethodInvoker(Sub() _mainView?.OnDataSourceChanged()))
                Return
            End If
            _mainView?.OnDataSourceChanged()
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base
    Public Class FocusedRowObjectChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property FocusedRowHandle As Integer
        Public ReadOnly Property Row As Object

        Public Sub New(rowHandle As Integer, row As Object)
            FocusedRowHandle = rowHandle
            Me.Row = row
        End Sub
    End Class

    Public Class OptionsBehavior
        Public Property Editable As Boolean = True
    End Class

    ''' <summary>Rows, focus and selection over the GridControl's data source; row handles are list indexes.</summary>
    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize
        Private _focusedRowHandle As Integer = Integer.MinValue
        Private _updateDepth As Integer
        Private _selectionDepth As Integer
        Private _selectionDirty As Boolean
        Protected ReadOnly Selected As New SortedSet(Of Integer)

        Public Property Name As String = String.Empty
        Public Property GridControl As GridControl
        Public ReadOnly Property Columns As New GridColumnCollection()
        Public ReadOnly Property OptionsBehavior As New OptionsBehavior()
        Public Event MouseDown As MouseEventHandler
        Public Event MouseMove As MouseEventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event FocusedRowObjectChanged As EventHandler(Of FocusedRowObjectChangedEventArgs)
        Public Event SelectionChanged As SelectionChangedEventHandler

        Friend MustOverride Sub Attach(grid As GridControl)
        Protected MustOverride Sub Repaint()

        Protected ReadOnly Property RowCount As Integer
            Get
                Dim rows = GridControl?.Rows
                Return If(rows Is Nothing, 0, rows.Count)
            End Get
        End Property

        Public Overridable Property FocusedRowHandle As Integer
            Get
                Return _focusedRowHandle
            End Get
            Set(value As Integer)
                If Not IsValidRowHandle(value) Then value = Integer.MinValue
                If _focusedRowHandle = value Then Return
                _focusedRowHandle = value
                Repaint()
                RaiseEvent FocusedRowObjectChanged(Me, New FocusedRowObjectChangedEventArgs(value, GetRow(value)))
            End Set
        End Property

        Public ReadOnly Property SelectedRowsCount As Integer
            Get
                Return Selected.Count
            End Get
        End Property

        Friend Overridable Sub OnDataSourceChanged()
            Selected.RemoveWhere(Function(h) h >= RowCount)
            If Not IsValidRowHandle(_focusedRowHandle) Then
                _focusedRowHandle = Integer.MinValue
                If RowCount > 0 Then FocusedRowHandle = 0 Else RaiseEvent FocusedRowObjectChanged(Me, New FocusedRowObjectChangedEventArgs(Integer.MinValue, Nothing))
            End If
            If _updateDepth = 0 Then Repaint()
        End Sub

        Public Sub RefreshData()
            OnDataSourceChanged()
        End Sub

        Public Sub BeginUpdate()
            _updateDepth += 1
        End Sub

        Public Sub EndUpdate()
            _updateDepth = Math.Max(0, _updateDepth - 1)
            If _updateDepth = 0 Then Repaint()
        End Sub

        Public Function GetRow(rowHandle As Integer) As Object
            Return If(IsValidRowHandle(rowHandle), GridControl.Rows(rowHandle), Nothing)
        End Function

        Public Function GetFocusedRow() As Object
            Return GetRow(_focusedRowHandle)
        End Function

        ''' <summary>
        ''' Returns the index unchanged when it is in range. DevExpress maps a data source index
        ''' through sorting and grouping, which this stub does not have.
        ''' </summary>
        Public Function GetRowHandle(dataSourceIndex As Integer) As Integer
            Return If(IsValidRowHandle(dataSourceIndex), dataSourceIndex, Integer.MinValue)
        End Function

        Public Function GetSelectedRows() As Integer()
            Return Selected.ToArray()
        End Function

        Public Function IsRowSelected(rowHandle As Integer) As Boolean
            Return Selected.Contains(rowHandle)
        End Function

        Public Function IsValidRowHandle(rowHandle As Integer) As Boolean
            Return rowHandle >= 0 AndAlso rowHandle < RowCount
        End Function

        Public Sub SelectRow(rowHandle As Integer)
            If IsValidRowHandle(rowHandle) AndAlso Selected.Add(rowHandle) Then OnSelectionChanged()
        End Sub

        Protected Sub UnselectRow(rowHandle As Integer)
            If Selected.Remove(rowHandle) Then OnSelectionChanged()
        End Sub

        Public Sub ClearSelection()
            If Selected.Count = 0 Then Return
            Selected.Clear()
            OnSelectionChanged()
        End Sub

        Public Sub BeginSelection()
            _selectionDepth += 1
        End Sub

        Public Sub EndSelection()
            _selectionDepth = Math.Max(0, _selectionDepth - 1)
            If _selectionDepth = 0 AndAlso _selectionDirty Then OnSelectionChanged()
        End Sub

        Protected Sub OnSelectionChanged()
            If _selectionDepth > 0 Then
                _selectionDirty = True
                Return
            End If
            _selectionDirty = False
            Repaint()
            RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs())
        End Sub

        Protected Sub RaiseMouseDown(e As MouseEventArgs)
            RaiseEvent MouseDown(Me, e)
        End Sub

        Protected Sub RaiseMouseMove(e As MouseEventArgs)
            RaiseEvent MouseMove(Me, e)
        End Sub

        Protected Sub RaiseMouseUp(e As MouseEventArgs)
            RaiseEvent MouseUp(Me, e)
        End Sub

        ''' <summary>The value of a row's field, read by FieldName.</summary>
        Protected Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            Dim row = GetRow(rowHandle)
            If row Is Nothing OrElse column Is Nothing OrElse String.IsNullOrEmpty(column.FieldName) Then Return Nothing
            Dim prop = TypeDescriptor.GetProperties(row).Find(column.FieldName, False)
            Return prop?.GetValue(row)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public MustInherit Class ColumnView
        Inherits BaseView
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.WinExplorer
    Public Enum WinExplorerViewStyle
        [Default]
        ExtraLarge
        Large
        Medium
        Small
    End Enum

    Public Enum IconItemSelectionMode
        [Default]
        Click
        Press
    End Enum

    Public Class WinExplorerViewColumns
        Public Property TextColumn As GridColumn
        Public Property DescriptionColumn As GridColumn
        Public Property ExtraLargeImageColumn As GridColumn
        Public Property LargeImageColumn As GridColumn
        Public Property MediumImageColumn As GridColumn
    End Class

    Public Class WinExplorerViewOptionsSelection
        Public Property AllowMarqueeSelection As Boolean
        Public Property ItemSelectionMode As IconItemSelectionMode
        Public Property MultiSelect As Boolean
    End Class

    Public Class WinExplorerViewOptionsView
        Public Property Style As WinExplorerViewStyle = WinExplorerViewStyle.ExtraLarge
        Public Property ImageLayoutMode As ImageLayoutMode = ImageLayoutMode.ZoomInside
    End Class

    Public Class WinExplorerViewStyleOptions
        Friend Owner As WinExplorerView
        Private _imageSize As Size = New Size(256, 256)
        Private _itemWidth As Integer
        Private _showDescription As DefaultBoolean = DefaultBoolean.Default

        Public Property ImageSize As Size
            Get
                Return _imageSize
            End Get
            Set(value As Size)
                _imageSize = value : Owner?.Relayout()
            End Set
        End Property

        Public Property ItemWidth As Integer
            Get
                Return _itemWidth
            End Get
            Set(value As Integer)
                _itemWidth = value : Owner?.Relayout()
            End Set
        End Property

        Public Property ShowDescription As DefaultBoolean
            Get
                Return _showDescription
            End Get
            Set(value As DefaultBoolean)
                _showDescription = value : Owner?.Relayout()
            End Set
        End Property
    End Class

    Public Class WinExplorerViewOptionsViewStyles
        Public ReadOnly Property ExtraLarge As New WinExplorerViewStyleOptions()
    End Class

    Public Class WinExplorerViewHitInfo
        Public Property InItem As Boolean
        Public Property RowHandle As Integer = Integer.MinValue
    End Class

    Public Class WinExplorerItemRow
        Public ReadOnly Property RowHandle As Integer

        Public Sub New(rowHandle As Integer)
            Me.RowHandle = rowHandle
        End Sub
    End Class

    Public Class WinExplorerItemViewInfo
        Public ReadOnly Property Row As WinExplorerItemRow

        Public Sub New(rowHandle As Integer)
            Row = New WinExplorerItemRow(rowHandle)
        End Sub
    End Class

    Public Class WinExplorerViewItemDoubleClickEventArgs
        Inherits EventArgs

        Public ReadOnly Property ItemInfo As WinExplorerItemViewInfo
        Public ReadOnly Property MouseInfo As MouseEventArgs

        Public Sub New(rowHandle As Integer, e As MouseEventArgs)
            ItemInfo = New WinExplorerItemViewInfo(rowHandle)
            MouseInfo = e
        End Sub
    End Class

    Public Class WinExplorerViewCustomDrawItemEventArgs
        Inherits EventArgs
        Private ReadOnly _drawDefault As Action

        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property ImageBounds As Rectangle
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property IsSelected As Boolean
        Public Property Handled As Boolean

        Friend Sub New(graphics As Graphics, bounds As Rectangle, imageBounds As Rectangle, rowHandle As Integer, isSelected As Boolean, drawDefault As Action)
            Me.Graphics = graphics
            Me.Bounds = bounds
            Me.ImageBounds = imageBounds
            Me.RowHandle = rowHandle
            Me.IsSelected = isSelected
            _drawDefault = drawDefault
        End Sub

        ''' <summary>Draws the default tile now.</summary>
        Public Sub Draw()
            _drawDefault()
        End Sub
    End Class

    ''' <summary>
    ''' A scrollable, wrapping grid of tiles: the image field ZoomInside the image size, the text
    ''' field below it. Click selects (Ctrl toggles, Shift extends), arrows move the focus.
    ''' </summary>
    Public Class WinExplorerView
        Inherits ColumnView
        Private Const Gap As Integer = 8
        Private Const Pad As Integer = 6
        Private _grid As GridControl
        Private _anchorRow As Integer = Integer.MinValue

        Public Property BorderStyle As BorderStyles
        Public ReadOnly Property ColumnSet As New WinExplorerViewColumns()
        ''' <summary>
        ''' AllowMarqueeSelection and ItemSelectionMode are stored but never read. Selection always
        ''' happens on mouse down, and dragging never draws the selection rectangle that DevExpress
        ''' shows when marquee selection is enabled.
        ''' </summary>
        Public ReadOnly Property OptionsSelection As New WinExplorerViewOptionsSelection()
        Public ReadOnly Property OptionsView As New WinExplorerViewOptionsView()
        Public ReadOnly Property OptionsViewStyles As New WinExplorerViewOptionsViewStyles()
        Public Event CustomDrawItem As EventHandler(Of WinExplorerViewCustomDrawItemEventArgs)
        Public Event ItemDoubleClick As EventHandler(Of WinExplorerViewItemDoubleClickEventArgs)

        Public Sub New()
            OptionsViewStyles.ExtraLarge.Owner = Me
        End Sub

        Friend Overrides Sub Attach(grid As GridControl)
            _grid = grid
            grid.AutoScroll = True
            AddHandler grid.Paint, AddressOf OnGridPaint
            AddHandler grid.Resize, Sub() Relayout()
            AddHandler grid.MouseDown, AddressOf OnGridMouseDown
            AddHandler grid.MouseMove, Sub(s, e) RaiseMouseMove(e)
            AddHandler grid.MouseUp, Sub(s, e) RaiseMouseUp(e)
            AddHandler grid.MouseDoubleClick, AddressOf OnGridDoubleClick
            AddHandler grid.KeyDown, AddressOf OnGridKeyDown
            Relayout()
        End Sub

        ''' <summary>
        ''' Every tile is sized from the ExtraLarge style options, whatever OptionsView.Style says.
        ''' DevExpress switches to the Large, Medium or Small options according to the style.
        ''' </summary>
        Private ReadOnly Property ImageSize As Size
            Get
                Return OptionsViewStyles.ExtraLarge.ImageSize
            End Get
        End Property

        Private ReadOnly Property TileSize As Size
            Get
                Dim w = Math.Max(OptionsViewStyles.ExtraLarge.ItemWidth, ImageSize.Width + 2 * Pad)
                Dim lines = If(OptionsViewStyles.ExtraLarge.ShowDescription <> DefaultBoolean.False AndAlso ColumnSet.DescriptionColumn IsNot Nothing, 2, 1)
                Dim textHeight = If(_grid Is Nothing, 16, _grid.Font.Height)
                Return New Size(w, ImageSize.Height + 2 * Pad + lines * (textHeight + 2))
            End Get
        End Property

        Private ReadOnly Property ColumnsPerRow As Integer
            Get
                If _grid Is Nothing Then Return 1
                Return Math.Max(1, (_grid.ClientSize.Width - Gap) \ (TileSize.Width + Gap))
            End Get
        End Property

        ''' <summary>A tile's bounds in scrolled client coordinates.</summary>
        Private Function TileBounds(rowHandle As Integer) As Rectangle
            Dim tile = TileSize
            Dim col = rowHandle Mod ColumnsPerRow
            Dim row = rowHandle \ ColumnsPerRow
            Dim scroll = _grid.AutoScrollPosition
            Return New Rectangle(Gap + col * (tile.Width + Gap) + scroll.X, Gap + row * (tile.Height + Gap) + scroll.Y, tile.Width, tile.Height)
        End Function

        Friend Sub Relayout()
            If _grid Is Nothing Then Return
            Dim rows = (RowCount + ColumnsPerRow - 1) \ ColumnsPerRow
            _grid.AutoScrollMinSize = New Size(0, Gap + rows * (TileSize.Height + Gap))
            _grid.Invalidate()
        End Sub

        Protected Overrides Sub Repaint()
            _grid?.Invalidate()
        End Sub

        Friend Overrides Sub OnDataSourceChanged()
            Relayout()
            MyBase.OnDataSourceChanged()
        End Sub

        Public Function CalcHitInfo(point As Point) As WinExplorerViewHitInfo
            Dim info As New WinExplorerViewHitInfo()
            If _grid Is Nothing Then Return info
            For handle = 0 To RowCount - 1
                If TileBounds(handle).Contains(point) Then
                    info.InItem = True
                    info.RowHandle = handle
                    Exit For
                End If
            Next
            Return info
        End Function

        Private Sub OnGridPaint(sender As Object, e As PaintEventArgs)
            For handle = 0 To RowCount - 1
                Dim bounds = TileBounds(handle)
                If Not bounds.IntersectsWith(e.ClipRectangle) Then Continue For
                Dim imageBounds = FitImage(handle, bounds)
                Dim h = handle
                Dim args As New WinExplorerViewCustomDrawItemEventArgs(e.Graphics, bounds, imageBounds, handle, IsRowSelected(handle), Sub() DrawTile(e.Graphics, h, bounds, imageBounds))
                RaiseEvent CustomDrawItem(Me, args)
                If Not args.Handled Then DrawTile(e.Graphics, handle, bounds, imageBounds)
            Next
        End Sub

        ''' <summary>The image's place in the tile: ZoomInside the image box, centred.</summary>
        Private Function FitImage(rowHandle As Integer, bounds As Rectangle) As Rectangle
            Dim box As New Rectangle(bounds.X + (bounds.Width - ImageSize.Width) \ 2, bounds.Y + Pad, ImageSize.Width, ImageSize.Height)
            Dim img = TryCast(GetRowCellValue(rowHandle, ColumnSet.ExtraLargeImageColumn), Image)
            If img Is Nothing OrElse img.Width <= 0 OrElse img.Height <= 0 Then Return box
            Dim scale = Math.Min(1.0, Math.Min(box.Width / img.Width, box.Height / img.Height))
            Dim w = Math.Max(1, CInt(img.Width * scale)), h = Math.Max(1, CInt(img.Height * scale))
            Return New Rectangle(box.X + (box.Width - w) \ 2, box.Y + (box.Height - h) \ 2, w, h)
        End Function

        Private Sub DrawTile(g As Graphics, rowHandle As Integer, bounds As Rectangle, imageBounds As Rectangle)
            If IsRowSelected(rowHandle) Then
                Using b As New SolidBrush(Color.FromArgb(60, SystemColors.Highlight))
                    g.FillRectangle(b, bounds)
                End Using
            End If
            If rowHandle = FocusedRowHandle Then
                Using p As New Pen(SystemColors.Highlight)
                    g.DrawRectangle(p, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1)
                End Using
            End If
            Dim img = TryCast(GetRowCellValue(rowHandle, ColumnSet.ExtraLargeImageColumn), Image)
            If img IsNot Nothing Then g.DrawImage(img, imageBounds)
            Dim lineHeight = _grid.Font.Height + 2
            Dim textTop = bounds.Y + Pad + ImageSize.Height + 2
            Dim flags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine
            Dim text = GetRowCellValue(rowHandle, ColumnSet.TextColumn)
            TextRenderer.DrawText(g, If(text Is Nothing, String.Empty, text.ToString()), _grid.Font, New Rectangle(bounds.X + 2, textTop, bounds.Width - 4, lineHeight), _grid.ForeColor, flags)
            If OptionsViewStyles.ExtraLarge.ShowDescription <> DefaultBoolean.False AndAlso ColumnSet.DescriptionColumn IsNot Nothing Then
                Dim description = GetRowCellValue(rowHandle, ColumnSet.DescriptionColumn)
                TextRenderer.DrawText(g, If(description Is Nothing, String.Empty, description.ToString()), _grid.Font, New Rectangle(bounds.X + 2, textTop + lineHeight, bounds.Width - 4, lineHeight), SystemColors.GrayText, flags)
            End If
        End Sub

        Private Sub OnGridMouseDown(sender As Object, e As MouseEventArgs)
            _grid.Focus()
            Dim args = DXMouseEventArgs.GetMouseArgs(e)
            RaiseMouseDown(args)
            If args.Handled Then Return
            Dim hit = CalcHitInfo(e.Location)
            If Not hit.InItem Then
                If e.Button = MouseButtons.Left Then ClearSelection()
                Return
            End If
            If e.Button = MouseButtons.Left OrElse Not IsRowSelected(hit.RowHandle) Then SelectByUser(hit.RowHandle, Control.ModifierKeys)
        End Sub

        ''' <summary>
        ''' A row focused without Shift, by a click, a key or the program, is where the next Shift
        ''' range starts.
        ''' </summary>
        Public Overrides Property FocusedRowHandle As Integer
            Get
                Return MyBase.FocusedRowHandle
            End Get
            Set(value As Integer)
                MyBase.FocusedRowHandle = value
                _anchorRow = MyBase.FocusedRowHandle
            End Set
        End Property

        ''' <summary>Ctrl toggles, Shift extends from the anchor, otherwise the row alone is selected.</summary>
        Private Sub SelectByUser(rowHandle As Integer, modifiers As Keys)
            Dim anchor = _anchorRow
            Dim toggle = OptionsSelection.MultiSelect AndAlso (modifiers And Keys.Control) = Keys.Control
            Dim extend = Not toggle AndAlso OptionsSelection.MultiSelect AndAlso (modifiers And Keys.Shift) = Keys.Shift AndAlso IsValidRowHandle(anchor)
            BeginSelection()
            Try
                If toggle Then
                    If IsRowSelected(rowHandle) Then UnselectRow(rowHandle) Else SelectRow(rowHandle)
                ElseIf extend Then
                    ClearSelection()
                    For h = Math.Min(anchor, rowHandle) To Math.Max(anchor, rowHandle)
                        SelectRow(h)
                    Next
                Else
                    ClearSelection()
                    SelectRow(rowHandle)
                End If
            Finally
                EndSelection()
            End Try
            FocusedRowHandle = rowHandle
            If extend Then _anchorRow = anchor
        End Sub

        Private Sub OnGridDoubleClick(sender As Object, e As MouseEventArgs)
            Dim hit = CalcHitInfo(e.Location)
            If hit.InItem Then RaiseEvent ItemDoubleClick(Me, New WinExplorerViewItemDoubleClickEventArgs(hit.RowHandle, e))
        End Sub

        Private Sub OnGridKeyDown(sender As Object, e As KeyEventArgs)
            If RowCount = 0 Then Return
            Dim current = If(IsValidRowHandle(FocusedRowHandle), FocusedRowHandle, 0)
            Dim target = current
            If e.KeyCode = Keys.A AndAlso e.Control AndAlso OptionsSelection.MultiSelect Then
                BeginSelection()
                For h = 0 To RowCount - 1
                    SelectRow(h)
                Next
                EndSelection()
                e.Handled = True
                Return
            End If
            Select Case e.KeyCode
                Case Keys.Left : target = current - 1
                Case Keys.Right : target = current + 1
                Case Keys.Up : target = current - ColumnsPerRow
                Case Keys.Down : target = current + ColumnsPerRow
                Case Else : Return
            End Select
            target = Math.Max(0, Math.Min(RowCount - 1, target))
            SelectByUser(target, e.Modifiers)
            e.Handled = True
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
    Public Class GridHitInfo
        Public Property InRow As Boolean
        Public Property RowHandle As Integer = Integer.MinValue
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid
    Public Class RowCellStyleEventArgs
        Inherits EventArgs

        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Appearance As New AppearanceObject()

        Public Sub New(rowHandle As Integer, column As GridColumn)
            Me.RowHandle = rowHandle
            Me.Column = column
        End Sub
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowFilter As Boolean = True
        Public Property AllowGroup As Boolean = True
        Public Property AllowSort As Boolean = True
    End Class

    Public Class GridOptionsMenu
        Public Property EnableColumnMenu As Boolean = True
    End Class

    Public Class GridOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
    End Class

    Public Class GridOptionsView
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowIndicator As Boolean = True
    End Class

    ''' <summary>A read-only grid of the visible columns, one row per object; RowCellStyle colours cells.</summary>
    Public Class GridView
        Inherits ColumnView
        Private _table As DataGridView
        Private _rowHeight As Integer = -1

        ''' <summary>
        ''' These options, and OptionsBehavior.Editable, are never read. The table is always
        ''' read-only, with unsortable columns and no group panel, filter, column menu or row
        ''' indicator, whereas DevExpress enables sorting, grouping, filtering and editing by
        ''' default.
        ''' </summary>
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization()
        Public ReadOnly Property OptionsMenu As New GridOptionsMenu()
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection()
        Public ReadOnly Property OptionsView As New GridOptionsView()
        Public Event RowCellStyle As EventHandler(Of RowCellStyleEventArgs)

        Public Property RowHeight As Integer
            Get
                Return _rowHeight
            End Get
            Set(value As Integer)
                _rowHeight = value
                If _table IsNot Nothing AndAlso value > 0 Then _table.RowTemplate.Height = value
            End Set
        End Property

        Friend Overrides Sub Attach(grid As GridControl)
            _table = New DataGridView() With {
                .Dock = DockStyle.Fill, .ReadOnly = True, .AutoGenerateColumns = False, .AllowUserToAddRows = False,
                .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False, .RowHeadersVisible = False,
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False,
                .BackgroundColor = SystemColors.Window, .BorderStyle = Windows.Forms.BorderStyle.None}
            If _rowHeight > 0 Then _table.RowTemplate.Height = _rowHeight
            AddHandler _table.CellFormatting, AddressOf OnCellFormatting
            AddHandler _table.CurrentCellChanged, Sub() MyBase.FocusedRowHandle = If(_table.CurrentCell Is Nothing, Integer.MinValue, _table.CurrentCell.RowIndex)
            AddHandler _table.MouseDown, AddressOf OnTableMouseDown
            AddHandler _table.MouseMove, Sub(s, e) RaiseMouseMove(e)
            AddHandler _table.MouseUp, Sub(s, e) RaiseMouseUp(e)
            grid.Controls.Add(_table)
            OnDataSourceChanged()
        End Sub

        Friend Overrides Sub OnDataSourceChanged()
            If _table IsNot Nothing Then
                ' The designers add the columns after the view is attached, so they are built with the first data.
                If _table.ColumnCount = 0 Then
                    ' The columns are built only once, so columns added, hidden or reordered after
                    ' the first data never reach the table. DevExpress updates its layout when
                    ' Columns change.
                    For Each column In Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex)
                        _table.Columns.Add(New DataGridViewTextBoxColumn() With {.HeaderText = column.Caption, .DataPropertyName = column.FieldName,
                                           .Name = column.Name, .Width = column.Width, .MinimumWidth = Math.Max(2, column.MinWidth), .Tag = column,
                                           .SortMode = DataGridViewColumnSortMode.NotSortable})
                    Next
                End If
                If Not ReferenceEquals(_table.DataSource, GridControl?.DataSource) Then _table.DataSource = GridControl?.DataSource
            End If
            MyBase.OnDataSourceChanged()
        End Sub

        Public Overrides Property FocusedRowHandle As Integer
            Get
                Return MyBase.FocusedRowHandle
            End Get
            Set(value As Integer)
                MyBase.FocusedRowHandle = value
                If _table IsNot Nothing AndAlso IsValidRowHandle(value) AndAlso _table.ColumnCount > 0 Then
                    _table.CurrentCell = _table.Rows(value).Cells(0)
                End If
            End Set
        End Property

        Protected Overrides Sub Repaint()
            _table?.Invalidate()
        End Sub

        Public Function CalcHitInfo(point As Point) As ViewInfo.GridHitInfo
            Dim info As New ViewInfo.GridHitInfo()
            If _table Is Nothing Then Return info
            Dim hit = _table.HitTest(point.X, point.Y)
            If hit.Type = DataGridViewHitTestType.Cell AndAlso hit.RowIndex >= 0 Then
                info.InRow = True
                info.RowHandle = hit.RowIndex
            End If
            Return info
        End Function

        Private Sub OnTableMouseDown(sender As Object, e As MouseEventArgs)
            Dim hit = CalcHitInfo(e.Location)
            If hit.InRow Then
                FocusedRowHandle = hit.RowHandle
                BeginSelection()
                ClearSelection()
                SelectRow(hit.RowHandle)
                EndSelection()
            End If
            RaiseMouseDown(DXMouseEventArgs.GetMouseArgs(e))
        End Sub

        Private Sub OnCellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim args As New RowCellStyleEventArgs(e.RowIndex, TryCast(_table.Columns(e.ColumnIndex).Tag, GridColumn))
            RaiseEvent RowCellStyle(Me, args)
            ' Only BackColor, ForeColor and FontStyleDelta reach the cell. Other appearance
            ' settings that DevExpress applies from RowCellStyle, such as a different font or text
            ' alignment, are dropped here.
            If Not args.Appearance.BackColor.IsEmpty Then e.CellStyle.BackColor = args.Appearance.BackColor
            If Not args.Appearance.ForeColor.IsEmpty Then e.CellStyle.ForeColor = args.Appearance.ForeColor
            If args.Appearance.FontStyleDelta <> FontStyle.Regular Then e.CellStyle.Font = New Font(_table.Font, args.Appearance.FontStyleDelta)
        End Sub
    End Class
End Namespace
