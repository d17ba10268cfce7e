' Drives the central asset grid of the main form: the empty-state overlay, thumbnail sizing,
' search and filter triggers, custom item drawing, mouse selection, drop acceptance, command
' enabling, and the asset context-menu actions. Filter controls and the search box converge on
' ApplyFiltersAndRefreshGrid, and the search box goes through a debounce timer first. Mouse
' handling is split across MouseDown, MouseUp and a deferred ApplyClickSelection that share the
' _click* and _pendingSingleSelectRowHandle fields, so MouseDown must record them before MouseUp
' consumes them. GetSelectedAssets is the common source of targets for every command, and
' SyncAssetCommandStates must run before the context menu appears so item states match the current
' selection and the busy flag.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.WinExplorer
Imports System.IO
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraTreeList
Imports WebAssetVault.Models
Imports WebAssetVault.Services

Partial Public Class MainForm
    Inherits XtraForm

    ''' <summary>
    ''' Shows the overlay only when the grid has nothing to display, then chooses one of three
    ''' messages: items filtered away, an empty Favorites node, or a plain empty folder. Only the
    ''' last case invites clicking and dropping.
    ''' </summary>
    Private Sub UpdateEmptyOverlayState()
        ' Despite its name, this value is True when the displayed list is empty, and that is what
        ' makes the overlay visible.
        Dim hasData As Boolean = _displayedItems.Count = 0
        pnlEmptyOverlay.Visible = hasData

        If Not hasData Then
            Return
        End If

        ' 全アイテムは存在するがフィルター・検索で除外されている場合
        If _allFolderItems.Count > 0 Then
            _isEmptyOverlayClickable = False
            lblEmptyIcon.Visible = False
            lblEmptyTitle.Text = "条件に一致する画像がありません"
            lblEmptyActionHint.Visible = False
            lblEmptySubtitle.Text = "検索キーワード・形式・容量・タグフィルタを解除するか、別のフォルダを選択してください。"
        ElseIf _activeTreeNode IsNot Nothing AndAlso _activeTreeNode.NodeKind = FolderNodeKind.Favorites Then
            _isEmptyOverlayClickable = False
            lblEmptyIcon.Visible = False
            lblEmptyTitle.Text = "お気に入り★登録された画像はまだありません"
            lblEmptyActionHint.Visible = False
            lblEmptySubtitle.Text = "よく使うWeb素材を選択して右ペインの「お気に入り」または右クリックメニューから登録できます。"
        Else
            _isEmptyOverlayClickable = True
            lblEmptyIcon.Visible = True
            lblEmptyTitle.Text = "ここに画像・フォルダをドラッグ＆ドロップ"
            lblEmptyActionHint.Text = "（またはクリックして画像ファイルを選択）"
            lblEmptyActionHint.Visible = True
            lblEmptySubtitle.Text = "WebP・AVIF・SVG・PNG・JPG・GIF・BMP・ICO 対応"
        End If

        ' All five overlay controls get the same cursor, so the hand shows over the labels as well
        ' as the panel background.
        Dim guideCursor As Cursor = If(_isEmptyOverlayClickable, Cursors.Hand, Cursors.Default)
        pnlEmptyOverlay.Cursor = guideCursor
        lblEmptyIcon.Cursor = guideCursor
        lblEmptyTitle.Cursor = guideCursor
        lblEmptyActionHint.Cursor = guideCursor
        lblEmptySubtitle.Cursor = guideCursor

        ' Hover is reset because the overlay's content and clickability may have just changed
        ' under a stationary mouse.
        _isEmptyOverlayHovered = False
        CenterEmptyOverlay()
        pnlEmptyOverlay.Invalidate()
    End Sub

    ''' <summary>
    ''' Fits the overlay inside the grid host and centres it; it is called on every host resize and
    ''' after each content update.
    ''' </summary>
    Private Sub CenterEmptyOverlay()
        ' Resize can fire before the designer has created these controls.
        If pnlGridHost Is Nothing OrElse pnlEmptyOverlay Is Nothing Then
            Return
        End If
        ' Width is the host width minus a 16px margin on each side, held between 260 and 416: a
        ' 300px host gives 268, a 1000px host gives 416, and a 200px host still gives 260.
        Dim targetWidth As Integer = Math.Max(260, Math.Min(416, pnlGridHost.ClientSize.Width - 32))
        If pnlEmptyOverlay.Width <> targetWidth Then
            pnlEmptyOverlay.Width = targetWidth
        End If
        lblEmptyIcon.Left = (pnlEmptyOverlay.Width - lblEmptyIcon.Width) \ 2
        ' Left and top have floors of 16 and 20, so on a host narrower or shorter than the overlay
        ' it sticks to the top-left instead of going off-screen.
        Dim centeredLeft As Integer = Math.Max(16, (pnlGridHost.ClientSize.Width - pnlEmptyOverlay.Width) \ 2)
        Dim centeredTop As Integer = Math.Max(20, (pnlGridHost.ClientSize.Height - pnlEmptyOverlay.Height) \ 2)
        pnlEmptyOverlay.Location = New System.Drawing.Point(centeredLeft, centeredTop)
    End Sub

    Private Sub pnlGridHost_Resize(sender As Object, e As EventArgs) Handles pnlGridHost.Resize
        CenterEmptyOverlay()
    End Sub

    Private Sub pnlEmptyOverlay_Paint(sender As Object, e As PaintEventArgs) Handles pnlEmptyOverlay.Paint
        ' The border is inset by one pixel and shrunk by three so a pen up to 2px wide is not
        ' clipped at the right and bottom edges.
        Dim rect As New Rectangle(1, 1, pnlEmptyOverlay.ClientSize.Width - 3, pnlEmptyOverlay.ClientSize.Height - 3)
        ' Skips drawing when the panel is too small for the 20px corner arcs to form a sensible
        ' shape.
        If rect.Width <= 4 OrElse rect.Height <= 4 Then
            Return
        End If

        ' Grey light border when not clickable, accent blue while hovered, and a mid slate
        ' otherwise.
        Dim borderColor As Color
        If Not _isEmptyOverlayClickable Then
            borderColor = ColorBorderLight
        ElseIf _isEmptyOverlayHovered Then
            borderColor = ColorAccentBlue
        Else
            borderColor = Color.FromArgb(148, 163, 184)
        End If

        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        Using path As New GraphicsPath()
            ' Four 90-degree arcs of 20px diameter trace a rounded rectangle clockwise from the
            ' top-left corner, and CloseFigure joins the last arc back to the first.
            Dim radius As Integer = 20
            path.AddArc(rect.X, rect.Y, radius, radius, 180, 90)
            path.AddArc(rect.Right - radius, rect.Y, radius, radius, 270, 90)
            path.AddArc(rect.Right - radius, rect.Bottom - radius, radius, radius, 0, 90)
            path.AddArc(rect.X, rect.Bottom - radius, radius, radius, 90, 90)
            path.CloseFigure()

            ' The line thickens to 2px only for a hovered clickable overlay. A dashed line marks
            ' the drop-target state, while the informational states use a solid line.
            Using pen As New Pen(borderColor, If(_isEmptyOverlayHovered AndAlso _isEmptyOverlayClickable, 2.0F, 1.5F))
                If _isEmptyOverlayClickable Then
                    pen.DashStyle = DashStyle.Dash
                End If
                e.Graphics.DrawPath(pen, path)
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Shared by the panel and every label, so entering any child also counts as hovering the
    ''' overlay.
    ''' </summary>
    Private Sub EmptyOverlay_MouseEnter(sender As Object, e As EventArgs) Handles pnlEmptyOverlay.MouseEnter, lblEmptyIcon.MouseEnter, lblEmptyTitle.MouseEnter, lblEmptyActionHint.MouseEnter, lblEmptySubtitle.MouseEnter
        If _isEmptyOverlayClickable AndAlso Not _isEmptyOverlayHovered Then
            _isEmptyOverlayHovered = True
            pnlEmptyOverlay.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Moving from the panel onto one of its labels raises MouseLeave on the panel. Hover is
    ''' cleared only when the cursor has really left the panel's client area, which stops the border
    ''' from flickering.
    ''' </summary>
    Private Sub EmptyOverlay_MouseLeave(sender As Object, e As EventArgs) Handles pnlEmptyOverlay.MouseLeave, lblEmptyIcon.MouseLeave, lblEmptyTitle.MouseLeave, lblEmptyActionHint.MouseLeave, lblEmptySubtitle.MouseLeave
        If _isEmptyOverlayHovered Then
            Dim mousePos As Point = pnlEmptyOverlay.PointToClient(Control.MousePosition)
            If Not pnlEmptyOverlay.ClientRectangle.Contains(mousePos) Then
                _isEmptyOverlayHovered = False
                pnlEmptyOverlay.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Values are clamped to 64–256px before use. Item width keeps 34px of room for the caption but
    ''' never drops below 118: 64px gives 118 and 200px gives 234.
    ''' </summary>
    Private Sub ApplyThumbnailSize(sizePx As Integer)
        Dim clamped As Integer = Math.Max(64, Math.Min(256, sizePx))
        lblThumbSizeValue.Text = $"{clamped}px"
        ' BeginUpdate/EndUpdate batch the two style changes into a single relayout, and Finally
        ' makes sure the view is unlocked even if setting a style throws.
        wevAssets.BeginUpdate()
        Try
            wevAssets.OptionsViewStyles.ExtraLarge.ImageSize = New Size(clamped, clamped)
            wevAssets.OptionsViewStyles.ExtraLarge.ItemWidth = Math.Max(118, clamped + 34)
        Finally
            wevAssets.EndUpdate()
        End Try
    End Sub

    Private Sub trkThumbSize_EditValueChanged(sender As Object, e As EventArgs) Handles trkThumbSize.EditValueChanged
        ApplyThumbnailSize(trkThumbSize.Value)
    End Sub

    ''' <summary>
    ''' Each keystroke restarts the timer, so filtering runs once the user pauses for the timer
    ''' interval instead of on every character.
    ''' </summary>
    Private Sub txtSearch_EditValueChanged(sender As Object, e As EventArgs) Handles txtSearch.EditValueChanged
        ' Ignores text set while the form is loading its initial state.
        If _isInitializing Then
            Return
        End If
        tmrSearchDebounce.Stop()
        tmrSearchDebounce.Start()
    End Sub

    Private Sub tmrSearchDebounce_Tick(sender As Object, e As EventArgs) Handles tmrSearchDebounce.Tick
        ' The timer is stopped first so it fires only once per pause.
        tmrSearchDebounce.Stop()
        ApplyFiltersAndRefreshGrid(Nothing)
    End Sub

    Private Sub btnClearSearch_Click(sender As Object, e As EventArgs) Handles btnClearSearch.Click
        ' Filtering runs at once here, not through the debounce, so the grid updates immediately.
        txtSearch.Text = String.Empty
        ApplyFiltersAndRefreshGrid(Nothing)
    End Sub

    ''' <summary>
    ''' One handler for every filter and sort control. The suppression flag lets code repopulate
    ''' these combos without setting off a refilter for each change.
    ''' </summary>
    Private Sub FilterControl_Changed(sender As Object, e As EventArgs) Handles cmbFormatFilter.SelectedIndexChanged, cmbSizeFilter.SelectedIndexChanged, chkFavoritesOnly.CheckedChanged, cmbTagFilter.SelectedIndexChanged, cmbSortField.SelectedIndexChanged
        If _isInitializing OrElse _isSuppressingFilterEvents Then
            Return
        End If
        ApplyFiltersAndRefreshGrid(Nothing)
    End Sub

    ''' <summary>
    ''' Draws the standard item first with e.Draw(), then paints a border, a format badge and a
    ''' favorite badge over the thumbnail. Setting Handled on every path keeps the grid from drawing
    ''' the item a second time over these overlays.
    ''' </summary>
    Private Sub wevAssets_CustomDrawItem(sender As Object, e As WinExplorerViewCustomDrawItemEventArgs) Handles wevAssets.CustomDrawItem
        e.Draw()
        Dim item As AssetItem = TryCast(wevAssets.GetRow(e.RowHandle), AssetItem)
        If item Is Nothing Then
            e.Handled = True
            Return
        End If

        Dim thumbBounds As Rectangle = e.ImageBounds
        ' Thumbnails 10px or smaller get no decorations, because the badges would not fit.
        If thumbBounds.Width <= 10 OrElse thumbBounds.Height <= 10 Then
            e.Handled = True
            Return
        End If

        ' 枠線（選択時は青）
        Using borderPen As New Pen(If(e.IsSelected, ColorAccentBlue, ColorBorderLight), If(e.IsSelected, 2.0F, 1.0F))
            ' One pixel is taken off width and height because DrawRectangle draws its right and
            ' bottom edges on those coordinates.
            e.Graphics.DrawRectangle(borderPen, thumbBounds.X, thumbBounds.Y, thumbBounds.Width - 1, thumbBounds.Height - 1)
        End Using

        ' 形式バッジ描画 (右上)
        If Not String.IsNullOrEmpty(item.FormatLabel) Then
            Dim formatBg As Color = GetFormatBadgeColor(item.FormatLabel)
            Using badgeFont As New Font("Yu Gothic UI", 7.5F, FontStyle.Bold)
                Dim textSize As SizeF = e.Graphics.MeasureString(item.FormatLabel, badgeFont)
                ' The badge is the measured text width rounded up plus 8px of padding, anchored
                ' 4px in from the top-right corner. For example, a text width of 30.2 gives a
                ' 39px-wide badge.
                Dim badgeWidth As Integer = CInt(Math.Ceiling(textSize.Width)) + 8
                Dim badgeHeight As Integer = 16
                Dim badgeRect As New Rectangle(thumbBounds.Right - badgeWidth - 4, thumbBounds.Top + 4, badgeWidth, badgeHeight)
                ' Alpha 225 leaves the badge slightly translucent over the image.
                Using bgBrush As New SolidBrush(Color.FromArgb(225, formatBg))
                    e.Graphics.FillRectangle(bgBrush, badgeRect)
                End Using
                Using textBrush As New SolidBrush(Color.White)
                    Dim textFormat As New StringFormat With {
                        .Alignment = StringAlignment.Center,
                        .LineAlignment = StringAlignment.Center
                    }
                    Using textFormat
                        e.Graphics.DrawString(item.FormatLabel, badgeFont, textBrush, badgeRect, textFormat)
                    End Using
                End Using
            End Using
        End If

        ' お気に入りバッジ描画 (左上)
        If item.IsFavorite Then
            ' A fixed 20x18 box 4px in from the top-left corner, so it never overlaps the
            ' right-aligned format badge on thumbnails of normal width.
            Dim favBadgeRect As New Rectangle(thumbBounds.Left + 4, thumbBounds.Top + 4, 20, 18)
            Using bgBrush As New SolidBrush(Color.FromArgb(235, ColorWarnBg))
                e.Graphics.FillRectangle(bgBrush, favBadgeRect)
            End Using
            Using iconFont As New Font("Yu Gothic UI", 10.0F, FontStyle.Bold)
                Using textBrush As New SolidBrush(ColorWarnText)
                    Dim iconFormat As New StringFormat With {
                        .Alignment = StringAlignment.Center,
                        .LineAlignment = StringAlignment.Center
                    }
                    Using iconFormat
                        e.Graphics.DrawString("★", iconFont, textBrush, favBadgeRect, iconFormat)
                    End Using
                End Using
            End Using
        End If

        e.Handled = True
    End Sub

    ''' <summary>
    ''' Maps the known format labels to theme colours. Any other label, including GIF, BMP and ICO,
    ''' falls back to a neutral slate.
    ''' </summary>
    Private Shared Function GetFormatBadgeColor(formatLabel As String) As Color
        Select Case formatLabel
            Case "WEBP"
                Return ColorAccentTeal
            Case "AVIF"
                Return ColorAccentBlue
            Case "SVG"
                Return ColorBadgeIndigo
            Case "PNG"
                Return ColorMainNavy
            Case "JPG"
                Return ColorBadgeSlate
            Case Else
                Return Color.FromArgb(100, 116, 139)
        End Select
    End Function

    Private Sub wevAssets_FocusedRowObjectChanged(sender As Object, e As FocusedRowObjectChangedEventArgs) Handles wevAssets.FocusedRowObjectChanged
        OnFocusedAssetChanged()
    End Sub

    Private Sub wevAssets_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles wevAssets.SelectionChanged
        ' Selection changes only update the count label; the inspector follows the focused row
        ' instead.
        UpdateItemStatsLabel()
    End Sub

    Private Sub wevAssets_ItemDoubleClick(sender As Object, e As WinExplorerViewItemDoubleClickEventArgs) Handles wevAssets.ItemDoubleClick
        Dim item As AssetItem = TryCast(wevAssets.GetRow(e.ItemInfo.Row.RowHandle), AssetItem)
        ' Double-click is ignored for items whose file no longer exists on disk.
        If item IsNot Nothing AndAlso File.Exists(item.FilePath) Then
            OpenAssetWithDefaultApp(item)
        End If
    End Sub

    Private Function GetCurrentDragOutTransferMode() As DropTransferMode
        Return _storage.Config.DefaultDragOutTransferMode
    End Function

    ''' <summary>
    ''' Right-click selects the clicked item unless it is already part of the selection, then opens
    ''' the menu. A left-click on an item records the state that MouseUp and ApplyClickSelection
    ''' need afterwards.
    ''' </summary>
    Private Sub wevAssets_MouseDown(sender As Object, e As MouseEventArgs) Handles wevAssets.MouseDown
        Dim hitInfo = wevAssets.CalcHitInfo(e.Location)
        ' Cleared on every press so a stale pending handle from an earlier click never applies.
        _pendingSingleSelectRowHandle = Integer.MinValue
        If e.Button = MouseButtons.Right Then
            If hitInfo.InItem AndAlso hitInfo.RowHandle >= 0 Then
                ' 右クリック対象が未選択なら、対象を選択状態に置き換えてからメニュー表示
                If Not wevAssets.IsRowSelected(hitInfo.RowHandle) Then
                    wevAssets.ClearSelection()
                    wevAssets.FocusedRowHandle = hitInfo.RowHandle
                    wevAssets.SelectRow(hitInfo.RowHandle)
                End If
                ShowAssetContextMenu(Control.MousePosition)
            End If
            Return
        End If

        If e.Button = MouseButtons.Left AndAlso hitInfo.InItem AndAlso hitInfo.RowHandle >= 0 Then
            _assetDragStartPoint = e.Location
            _assetDragCandidate = True
            _clickRowHandle = hitInfo.RowHandle
            _clickModifiers = Control.ModifierKeys
            ' The selection is captured before the grid changes it, so a Ctrl-click can later be
            ' worked out against it.
            _clickSelectionBefore = wevAssets.GetSelectedRows()
            ' A plain click on an item that is already in a multi-selection is swallowed here.
            ' This keeps the whole selection intact in case a drag follows, and MouseUp reduces it
            ' to the single item if no drag took place.
            If Control.ModifierKeys = Keys.None AndAlso wevAssets.SelectedRowsCount > 1 AndAlso wevAssets.IsRowSelected(hitInfo.RowHandle) Then
                _pendingSingleSelectRowHandle = hitInfo.RowHandle
                Dim mouseArgs = DXMouseEventArgs.GetMouseArgs(e)
                mouseArgs.Handled = True
                Return
            End If
        Else
            _assetDragCandidate = False
            _clickRowHandle = Integer.MinValue
        End If
    End Sub

    ''' <summary>
    ''' Also clears the drag candidate, so any later mouse movement no longer counts as a drag.
    ''' </summary>
    Private Sub wevAssets_MouseUp(sender As Object, e As MouseEventArgs) Handles wevAssets.MouseUp
        _assetDragCandidate = False

        ' Finishes the deferred single-select from MouseDown. OnFocusedAssetChanged is called
        ' explicitly because the focused handle may not change, and then no focus event would
        ' fire.
        If e.Button = MouseButtons.Left AndAlso _pendingSingleSelectRowHandle <> Integer.MinValue Then
            Dim rowHandle As Integer = _pendingSingleSelectRowHandle
            _pendingSingleSelectRowHandle = Integer.MinValue
            wevAssets.ClearSelection()
            wevAssets.FocusedRowHandle = rowHandle
            wevAssets.SelectRow(rowHandle)
            OnFocusedAssetChanged()
        End If

        If e.Button = MouseButtons.Left AndAlso _clickRowHandle <> Integer.MinValue Then
            Dim rowHandle As Integer = _clickRowHandle
            Dim modifiers As Keys = _clickModifiers
            Dim selectionBefore As Integer() = _clickSelectionBefore
            _clickRowHandle = Integer.MinValue
            ' BeginInvoke posts the selection work to run after the current mouse processing
            ' returns. The disposal and handle checks avoid posting to a form that is closing.
            If Not IsDisposed AndAlso IsHandleCreated Then
                BeginInvoke(CType(Sub() ApplyClickSelection(rowHandle, modifiers, selectionBefore), MethodInvoker))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the selection from the click state captured at MouseDown. With no modifier only the
    ''' clicked row stays selected. With Ctrl the clicked row is toggled within the earlier
    ''' selection: before {1,3} plus a click on 3 gives {1}, and a click on 5 gives {1,3,5}.
    ''' Shift-clicks and invalid handles are left to the grid.
    ''' </summary>
    Private Sub ApplyClickSelection(rowHandle As Integer, modifiers As Keys, before As Integer())
        If (modifiers And Keys.Shift) <> Keys.Shift AndAlso wevAssets.IsValidRowHandle(rowHandle) Then
            Dim target As New HashSet(Of Integer)()
            If (modifiers And Keys.Control) = Keys.Control Then
                target.UnionWith(before)
                If Not target.Remove(rowHandle) Then
                    target.Add(rowHandle)
                End If
            Else
                target.Add(rowHandle)
            End If
            ' The selection is rewritten only when it differs from the target, which avoids a
            ' needless SelectionChanged round.
            If Not New HashSet(Of Integer)(wevAssets.GetSelectedRows()).SetEquals(target) Then
                ' BeginSelection/EndSelection batch the clear and re-select into one selection
                ' change.
                wevAssets.BeginSelection()
                Try
                    wevAssets.ClearSelection()
                    For Each handle As Integer In target
                        wevAssets.SelectRow(handle)
                    Next
                Finally
                    wevAssets.EndSelection()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' The grid, its host and every overlay control share the same drop feedback, so a drop is
    ''' accepted wherever the pointer sits over the centre pane.
    ''' </summary>
    Private Sub CenterPane_DragEnter(sender As Object, e As DragEventArgs) Handles pnlGridHost.DragEnter, grdAssets.DragEnter, pnlEmptyOverlay.DragEnter, lblEmptyIcon.DragEnter, lblEmptyTitle.DragEnter, lblEmptyActionHint.DragEnter, lblEmptySubtitle.DragEnter
        UpdateCenterPaneDragEffect(e)
    End Sub

    Private Sub CenterPane_DragOver(sender As Object, e As DragEventArgs) Handles pnlGridHost.DragOver, grdAssets.DragOver, pnlEmptyOverlay.DragOver, lblEmptyIcon.DragOver, lblEmptyTitle.DragOver, lblEmptyActionHint.DragOver, lblEmptySubtitle.DragOver
        UpdateCenterPaneDragEffect(e)
    End Sub

    ''' <summary>
    ''' Only external file drops are accepted. KeyState bit 4 (Shift) forces Move and bit 8 (Ctrl)
    ''' forces Copy; with neither held, the configured drop transfer mode decides, and anything
    ''' other than Move means Copy.
    ''' </summary>
    Private Sub UpdateCenterPaneDragEffect(e As DragEventArgs)
        ' 内部ドラッグ（アセット／ツリーフォルダ）は受け付けない
        If e.Data.GetDataPresent(InternalAssetPathsFormat) OrElse e.Data.GetDataPresent(InternalTreeFolderFormat) Then
            e.Effect = DragDropEffects.None
            Return
        End If

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            If (e.KeyState And 4) = 4 Then
                e.Effect = DragDropEffects.Move
            ElseIf (e.KeyState And 8) = 8 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = If(GetCurrentDropTransferMode() = DropTransferMode.Move, DragDropEffects.Move, DragDropEffects.Copy)
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Imports go into the active tree node only if it is a physical folder that still exists.
    ''' Virtual nodes such as Favorites fall back to the storage service's default inbox.
    ''' </summary>
    Private Function ResolveActiveImportDirectory() As String
        If _activeTreeNode IsNot Nothing AndAlso _activeTreeNode.IsPhysicalFolder AndAlso Directory.Exists(_activeTreeNode.FullPath) Then
            Return _activeTreeNode.FullPath
        End If
        Return _storage.EnsureDefaultInboxDirectory()
    End Function

    ''' <summary>
    ''' Sets the busy flag first, because all three sync methods that follow read it to enable or
    ''' disable commands.
    ''' </summary>
    Private Sub SetOperationBusy(busy As Boolean)
        _isOperationBusy = busy
        SyncAssetCommandStates()
        SyncTreeCommandStates(True)
        UpdateUndoButtonState()
    End Sub

    Private Sub ShowOperationBusyMessage()
        XtraMessageBox.Show(Me, "他のファイル処理が実行中です。完了後に再実行してください。", "処理中", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' A close requested during an operation is carried out here once the operation ends. The flag
    ''' is cleared before the close is posted so it cannot run twice.
    ''' </summary>
    Private Sub CloseIfPendingAfterOperation()
        If _closeAfterOperation Then
            _closeAfterOperation = False
            If Not IsDisposed Then
                BeginInvoke(CType(AddressOf Close, MethodInvoker))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the selected rows as assets, skipping handles that do not map to an AssetItem. If
    ''' nothing is selected, it falls back to the asset the inspector is showing.
    ''' </summary>
    Private Function GetSelectedAssets() As List(Of AssetItem)
        Dim results As New List(Of AssetItem)
        For Each rowHandle As Integer In wevAssets.GetSelectedRows()
            Dim item As AssetItem = TryCast(wevAssets.GetRow(rowHandle), AssetItem)
            If item IsNot Nothing Then
                results.Add(item)
            End If
        Next

        If results.Count = 0 AndAlso _currentSelectedAsset IsNot Nothing Then
            results.Add(_currentSelectedAsset)
        End If

        Return results
    End Function

    Private Sub SyncAssetCommandStates()
        Dim selectedAssets As List(Of AssetItem) = GetSelectedAssets()
        ' Commands also need a non-empty grid, so the inspector fallback alone cannot enable them
        ' while the grid is empty.
        Dim hasAsset As Boolean = _displayedItems.Count > 0 AndAlso selectedAssets.Count > 0
        ' Only the first selected item is checked for an existing file, since open-default and
        ' copy-image act on that one item.
        Dim hasSingleExistingFile As Boolean = hasAsset AndAlso File.Exists(selectedAssets(0).FilePath)

        ' Commands that change files are also disabled while an operation is busy; read-only and
        ' metadata commands only need an asset.
        bbiImportFiles.Enabled = Not _isOperationBusy
        bbiExportWebp.Enabled = hasAsset AndAlso Not _isOperationBusy
        bbiBatchRename.Enabled = hasAsset AndAlso Not _isOperationBusy
        bbiUndoRename.Enabled = _renameService.CanUndo AndAlso Not _isOperationBusy
        bbiInspectorFavorite.Enabled = hasAsset
        bbiInspectorCopyPath.Enabled = hasAsset
        bbiInspectorCopyImgTag.Enabled = hasAsset

        bbiAssetOpenDefault.Enabled = hasSingleExistingFile
        bbiAssetOpenExplorer.Enabled = hasAsset
        bbiAssetCopyPath.Enabled = hasAsset
        bbiAssetCopyImgTag.Enabled = hasAsset
        bbiAssetCopyImage.Enabled = hasSingleExistingFile
        bbiAssetExportWebp.Enabled = hasAsset AndAlso Not _isOperationBusy
        bbiAssetBatchRename.Enabled = hasAsset AndAlso Not _isOperationBusy
        bbiAssetEditTags.Enabled = hasAsset
        bbiAssetToggleFavorite.Enabled = hasAsset
        bbiAssetDelete.Enabled = hasAsset AndAlso Not _isOperationBusy

        ' The caption names the exact action for one item; for several items with mixed favorite
        ' states it offers a neutral toggle.
        If selectedAssets.Count = 1 Then
            bbiAssetToggleFavorite.Caption = If(selectedAssets(0).IsFavorite, "お気に入り★を解除", "お気に入り★に登録")
        Else
            bbiAssetToggleFavorite.Caption = "お気に入り★を切り替え"
        End If
    End Sub

    Private Sub ShowAssetContextMenu(screenPoint As Point)
        ' States are synced both here and in BeforePopup, so the menu is correct whatever way it
        ' is opened.
        SyncAssetCommandStates()
        pmAsset.ShowPopup(screenPoint)
    End Sub

    Private Sub pmAsset_BeforePopup(sender As Object, e As CancelEventArgs) Handles pmAsset.BeforePopup
        SyncAssetCommandStates()
    End Sub

    Private Sub bbiAssetOpenDefault_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAssetOpenDefault.ItemClick
        Dim selectedAssets As List(Of AssetItem) = GetSelectedAssets()
        If selectedAssets.Count > 0 Then
            OpenAssetWithDefaultApp(selectedAssets(0))
        End If
    End Sub

    ''' <summary>
    ''' Missing files are skipped silently. A failed launch shows the path so the user can find the
    ''' file.
    ''' </summary>
    Private Sub OpenAssetWithDefaultApp(item As AssetItem)
        If item Is Nothing OrElse Not File.Exists(item.FilePath) Then
            Return
        End If
        If Not WebMarkupHelper.OpenFileWithDefaultApp(item.FilePath) Then
            XtraMessageBox.Show(Me, "既定アプリでファイルを開けませんでした。" & Environment.NewLine & item.FilePath, "ファイル起動エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub bbiAssetCopyPath_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAssetCopyPath.ItemClick
        CopySelectedFilePaths()
    End Sub

    Private Sub bbiAssetOpenExplorer_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAssetOpenExplorer.ItemClick
        Dim selectedAssets As List(Of AssetItem) = GetSelectedAssets()
        If selectedAssets.Count > 0 Then
            WebMarkupHelper.OpenInExplorerSelect(selectedAssets(0).FilePath)
        End If
    End Sub

    Private Sub bbiAssetExportWebp_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAssetExportWebp.ItemClick
        OpenWebpExportDialog()
    End Sub

    Private Sub bbiAssetBatchRename_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAssetBatchRename.ItemClick
        OpenBatchRenameDialog()
    End Sub

    Private Sub bbiAssetEditTags_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAssetEditTags.ItemClick
        EditTagsForSelectedAssets()
    End Sub

    Private Sub bbiAssetToggleFavorite_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAssetToggleFavorite.ItemClick
        ToggleFavoriteForAssets(GetSelectedAssets())
    End Sub

    Private Sub bbiAssetDelete_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAssetDelete.ItemClick
        DeleteSelectedAssetsToRecycleBin()
    End Sub

    Private Sub CopySelectedFilePaths()
        Dim selectedAssets As List(Of AssetItem) = GetSelectedAssets()
        If selectedAssets.Count = 0 Then
            Return
        End If

        ' Paths are joined one per line, and the status text is updated only if the clipboard
        ' write succeeded.
        If WebMarkupHelper.CopyTextToClipboard(String.Join(Environment.NewLine, selectedAssets.Select(Function(x) x.FilePath))) Then
            SetStatusText($"ファイルパスをコピーしました（{selectedAssets.Count}件）")
        End If
    End Sub

    ''' <summary>
    ''' Replaces, rather than merges, the tags of every selected asset with the parsed input, and
    ''' seeds the prompt with the first asset's tags. A cancelled input box returns Nothing and
    ''' changes nothing.
    ''' </summary>
    Private Sub EditTagsForSelectedAssets()
        Dim selectedAssets As List(Of AssetItem) = GetSelectedAssets()
        If selectedAssets.Count = 0 Then
            Return
        End If

        Dim promptText As String
        Dim defaultValue As String
        If selectedAssets.Count = 1 Then
            promptText = $"「{selectedAssets(0).FileName}」に設定するタグをカンマ区切りで入力してください。"
            defaultValue = selectedAssets(0).TagsText
        Else
            promptText = $"選択中の {selectedAssets.Count}件 の画像へ一括設定するタグをカンマ区切りで入力してください。"
            defaultValue = selectedAssets(0).TagsText
        End If

        Dim inputText As String = XtraInputBox.Show(Me, promptText, "タグの編集", defaultValue)
        If inputText Is Nothing Then
            Return
        End If

        Dim tags As List(Of String) = LibraryStorageService.ParseTagsInput(inputText)
        For Each asset As AssetItem In selectedAssets
            ' Each asset gets its own copy of the list, so a later change to one asset's tags
            ' cannot show up in another asset or in the stored copy.
            Dim copiedTags = New List(Of String)(tags)
            asset.Tags = copiedTags
            asset.NotifyTagsUpdated()
            _storage.SetTags(asset.FilePath, copiedTags)
        Next

        ' Updates the inspector's tag box only when the asset it shows was edited. The suppression
        ' flag is raised so the inspector's change handlers skip this programmatic update.
        If _currentSelectedAsset IsNot Nothing AndAlso selectedAssets.Contains(_currentSelectedAsset) Then
            _isSuppressingInspectorEvents = True
            Try
                txtMetaTags.Text = _currentSelectedAsset.TagsText
            Finally
                _isSuppressingInspectorEvents = False
            End Try
            lblMetaSaveState.Text = "タグを保存しました"
        End If

        RefreshTagDropdowns()
        SetStatusText($"タグを更新しました（{selectedAssets.Count}件）")
        ' Refilters only when the tag filter is off its first entry, because only then can the new
        ' tags change which items match.
        If cmbTagFilter.SelectedIndex > 0 Then
            ApplyFiltersAndRefreshGrid(Nothing)
        End If
    End Sub

End Class
