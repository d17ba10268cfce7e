Imports System.IO
Imports System.Globalization
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.Utils.Svg
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Repository
Imports WebAssetVault.Models
Imports WebAssetVault.Services

Partial Public Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Gathers the selection, asks for confirmation with a singular or plural message, then moves
    ''' each file through the transfer service, which also receives the storage and thumbnail
    ''' services. Example: with three files selected where the second throws, one error box names
    ''' it, the other two are still moved, and the status bar reports 2.
    ''' </summary>
    Private Sub DeleteSelectedAssetsToRecycleBin()
        Dim targets = GetSelectedAssets()
        ' An empty selection returns before the busy check, so no busy message appears when there
        ' is nothing to act on.
        If targets.Count = 0 Then Return
        If _isOperationBusy Then
            ShowOperationBusyMessage()
            Return
        End If

        ' One file is named in the prompt; several are shown only as a count.
        Dim confirmMessage As String = If(
            targets.Count = 1,
            String.Format(CultureInfo.InvariantCulture, "「{0}」をごみ箱へ移動しますか？", targets(0).FileName),
            String.Format(CultureInfo.InvariantCulture, "選択中の {0}件 の画像をごみ箱へ移動しますか？", targets.Count)
        )

        If XtraMessageBox.Show(Me, confirmMessage, "削除確認", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return

        Dim succeededCount As Integer = 0

        For Each item In targets
            ' Each file has its own Try, so one failure shows its error and the loop moves on to
            ' the remaining files.
            Try
                _transferService.DeleteFileToRecycleBin(item.FilePath, _storage, _thumbnailService)
                succeededCount += 1
            Catch ex As Exception
                XtraMessageBox.Show(Me, item.FileName & " の削除に失敗しました: " & ex.Message, "削除エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Next

        ' The view is refreshed only when at least one file was moved; if every file failed, the
        ' grid stays as it was.
        If succeededCount > 0 Then
            SetStatusText(String.Format(CultureInfo.InvariantCulture, "{0}件の画像をごみ箱へ移動しました。", succeededCount))
            RefreshCurrentViewAsync(False)
        End If
    End Sub

#Region "Inspectorの更新とプレビューパイプライン"

    Private Sub picPreview_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picPreview.MouseDown
        ' Control.MousePosition gives screen coordinates, which the context menu needs; e.Location
        ' would be relative to the picture box.
        If e.Button = MouseButtons.Right AndAlso _currentSelectedAsset IsNot Nothing Then
            ShowAssetContextMenu(Control.MousePosition)
        End If
    End Sub

    Private Sub OnFocusedAssetChanged()
        ' 未保存の入力を破棄前に自動保存
        SavePendingInspectorChangesImmediate()

        Dim focusedItem As AssetItem = TryCast(wevAssets.GetFocusedRow(), AssetItem)
        ' Focusing the same row again skips reloading the inspector and preview; pending edits
        ' have already been saved above.
        If Object.ReferenceEquals(_currentSelectedAsset, focusedItem) Then Return
        _currentSelectedAsset = focusedItem
        If focusedItem Is Nothing Then
            ClearSelectedInspector()
            Return
        End If
        PopulateInspectorForAsset(focusedItem)
        LoadSelectedPreviewAsync(focusedItem)
    End Sub

    ''' <summary>
    ''' The debounce timers are stopped and the in-flight preview load is cancelled first, so a late
    ''' tick or a finished load cannot act after the selection is cleared.
    ''' </summary>
    Private Sub ClearSelectedInspector()
        tmrTagSave.Stop()
        tmrMemoSave.Stop()
        CancelTokenSourceSafe(_previewLoadCts)
        _currentSelectedAsset = Nothing
        DisposeCurrentPreviewBitmaps()
        picPreview.Image = Nothing
        ' While this flag is set, the editor change handlers ignore the programmatic resets below,
        ' so they do not show "編集中..." or restart the timers.
        _isSuppressingInspectorEvents = True
        Try
            lblMetaFileName.Text = "未選択"
            lblMetaFormat.Text = "-"
            lblMetaDimensions.Text = "-"
            lblMetaSize.Text = "-"
            ' Resets the size label from the warning colour to the normal text colour that
            ' UpdateInspectorMetadataLabels also uses.
            lblMetaSize.Appearance.ForeColor = Color.FromArgb(30, 41, 59)
            lblMetaModified.Text = "-"
            txtMetaPath.Text = String.Empty
            txtMetaTags.Text = String.Empty
            memMetaNotes.Text = String.Empty
            lblMetaSaveState.Text = String.Empty
            ' With no asset, the favourite, copy and tag/memo editors are disabled;
            ' PopulateInspectorForAsset turns the editors back on.
            bbiInspectorFavorite.Enabled = False
            bbiInspectorFavorite.Checked = False
            bbiInspectorFavorite.Caption = "お気に入り"
            bbiInspectorCopyPath.Enabled = False
            bbiInspectorCopyImgTag.Enabled = False
            txtMetaTags.Enabled = False
            cmbQuickTagAdd.Enabled = False
            memMetaNotes.Enabled = False
        Finally
            _isSuppressingInspectorEvents = False
        End Try
        ' Command states are synced after the flag is released so they reflect the cleared
        ' selection.
        SyncAssetCommandStates()
    End Sub

    Private Sub PopulateInspectorForAsset(item As AssetItem)
        ' Pending debounce ticks are dropped so they cannot fire against the values about to be
        ' loaded, and loading is suppressed so it does not look like a user edit.
        tmrTagSave.Stop()
        tmrMemoSave.Stop()
        _isSuppressingInspectorEvents = True
        Try
            lblMetaFileName.Text = item.FileName
            UpdateInspectorMetadataLabels(item)
            txtMetaPath.Text = item.FilePath
            txtMetaTags.Text = item.TagsText
            memMetaNotes.Text = item.Memo
            lblMetaSaveState.Text = String.Empty
            UpdateFavoriteButtonStyle(item.IsFavorite)
            txtMetaTags.Enabled = True
            cmbQuickTagAdd.Enabled = True
            memMetaNotes.Enabled = True
        Finally
            _isSuppressingInspectorEvents = False
        End Try
        SyncAssetCommandStates()
    End Sub

    Private Sub UpdateInspectorMetadataLabels(item As AssetItem)
        lblMetaFormat.Text = item.FormatLabel
        lblMetaDimensions.Text = item.DimensionsText
        lblMetaSize.Text = item.FileSizeText
        ' 204800 bytes is 200 × 1024. Files at or above it show the warning colour: 204,800 bytes
        ' is highlighted, 204,799 is not.
        lblMetaSize.Appearance.ForeColor = If(item.FileSizeBytes >= 204800, ColorWarnText, Color.FromArgb(30, 41, 59))
        lblMetaModified.Text = item.LastWriteTimeLocalText
    End Sub

    Private Sub UpdateFavoriteButtonStyle(isFav As Boolean)
        bbiInspectorFavorite.Checked = isFav
        bbiInspectorFavorite.Caption = If(isFav, "お気に入り済", "お気に入り")
    End Sub

    ''' <summary>
    ''' Takes ownership of rawBitmap: the previous raw and composited bitmaps are disposed first,
    ''' and the new one is disposed later by DisposeCurrentPreviewBitmaps, so callers must not
    ''' dispose it themselves.
    ''' </summary>
    Private Sub SetRawPreviewBitmapAndRender(rawBitmap As System.Drawing.Bitmap)
        DisposeCurrentPreviewBitmaps()
        _currentRawPreviewBitmap = rawBitmap
        RenderCompositedPreview()
    End Sub

    ''' <summary>
    ''' Rebuilds the displayed image from the kept raw bitmap over the current background. A
    ''' background change can therefore re-render without reloading the file. The old composite is
    ''' detached from the control before it is disposed.
    ''' </summary>
    Private Sub RenderCompositedPreview()
        If _currentCompositedPreviewBitmap IsNot Nothing Then
            picPreview.Image = Nothing
            _currentCompositedPreviewBitmap.Dispose()
            _currentCompositedPreviewBitmap = Nothing
        End If

        ' This sets the control's own back colour around the image. In checkerboard mode with no
        ' image, the custom colour is turned off entirely.
        Select Case _previewBgMode
            Case PreviewBackgroundMode.White
                picPreview.Properties.Appearance.BackColor = Color.White
                picPreview.Properties.Appearance.Options.UseBackColor = True
            Case PreviewBackgroundMode.Dark
                picPreview.Properties.Appearance.BackColor = Color.FromArgb(30, 41, 59)
                picPreview.Properties.Appearance.Options.UseBackColor = True
            Case Else
                If _currentRawPreviewBitmap Is Nothing Then
                    picPreview.Properties.Appearance.Options.UseBackColor = False
                Else
                    picPreview.Properties.Appearance.BackColor = Color.FromArgb(241, 245, 249)
                    picPreview.Properties.Appearance.Options.UseBackColor = True
                End If
        End Select

        ' Without a raw bitmap there is nothing to composite, so only the back colour applied
        ' above is visible.
        If _currentRawPreviewBitmap Is Nothing Then
            picPreview.Image = Nothing
            Return
        End If

        ' Math.Max(1, …) keeps the Bitmap constructor from receiving a zero dimension.
        Dim bitmapWidth As Integer = Math.Max(1, _currentRawPreviewBitmap.Width)
        Dim bitmapHeight As Integer = Math.Max(1, _currentRawPreviewBitmap.Height)
        Dim composited As New System.Drawing.Bitmap(bitmapWidth, bitmapHeight, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(composited)
            g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighQuality
            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
            Select Case _previewBgMode
                Case PreviewBackgroundMode.White
                    g.Clear(Color.White)
                Case PreviewBackgroundMode.Dark
                    g.Clear(Color.FromArgb(30, 41, 59))
                Case Else
                    ' The tile size is the longer side divided by 48, clamped to 8–32. For
                    ' 1920×1080, 1920\48 = 40, clamped to 32; for 600×400 it is 12; for 200×150 it
                    ' is 4, raised to 8.
                    Dim tileSize As Integer = Math.Max(8, Math.Min(32, Math.Max(bitmapWidth, bitmapHeight) \ 48))
                    DrawCheckerboardBackground(g, bitmapWidth, bitmapHeight, tileSize)
            End Select
            ' The image is drawn at its own size at the origin, so the composite matches the raw
            ' pixels one to one, and transparent areas show the background drawn first.
            g.DrawImage(_currentRawPreviewBitmap, 0, 0, bitmapWidth, bitmapHeight)
        End Using

        ' The composite is owned by this field until the next render or
        ' DisposeCurrentPreviewBitmaps disposes it.
        _currentCompositedPreviewBitmap = composited
        picPreview.Image = _currentCompositedPreviewBitmap
    End Sub

    Private Shared Sub DrawCheckerboardBackground(g As System.Drawing.Graphics, targetWidth As Integer, targetHeight As Integer, tileSize As Integer)
        ' The cell is a 2×2 block of tiles (for example 24×24 for tileSize 12). It is white, with
        ' the top-right and bottom-left tiles filled grey, and it repeats seamlessly.
        Using cell As New System.Drawing.Bitmap(tileSize * 2, tileSize * 2, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Using cg As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(cell)
                cg.Clear(Color.White)
                Using alt As New System.Drawing.SolidBrush(Color.FromArgb(226, 232, 240))
                    cg.FillRectangle(alt, tileSize, 0, tileSize, tileSize)
                    cg.FillRectangle(alt, 0, tileSize, tileSize, tileSize)
                End Using
            End Using
            ' WrapMode.Tile repeats the cell from the Graphics origin, so the pattern starts at
            ' the image's top-left corner.
            Using texBrush As New System.Drawing.TextureBrush(cell, System.Drawing.Drawing2D.WrapMode.Tile)
                g.FillRectangle(texBrush, 0, 0, targetWidth, targetHeight)
            End Using
        End Using
    End Sub

    Private Sub DisposeCurrentPreviewBitmaps()
        ' The control's Image is cleared first so it never holds a bitmap that has already been
        ' disposed.
        picPreview.Image = Nothing
        If _currentCompositedPreviewBitmap IsNot Nothing Then
            _currentCompositedPreviewBitmap.Dispose()
            _currentCompositedPreviewBitmap = Nothing
        End If
        If _currentRawPreviewBitmap IsNot Nothing Then
            _currentRawPreviewBitmap.Dispose()
            _currentRawPreviewBitmap = Nothing
        End If
    End Sub

    Private Sub UpdatePreviewBgButtons()
        ' The preview toolbar and the view menu each carry their own background buttons. Both sets
        ' are set from the one mode field so exactly one button in each set is checked.
        Dim isChecker As Boolean = _previewBgMode = PreviewBackgroundMode.Checkerboard
        Dim isWhite As Boolean = _previewBgMode = PreviewBackgroundMode.White
        Dim isDark As Boolean = _previewBgMode = PreviewBackgroundMode.Dark
        bbiPrevBgChecker.Checked = isChecker
        bbiPrevBgWhite.Checked = isWhite
        bbiPrevBgDark.Checked = isDark
        bbiViewBgChecker.Checked = isChecker
        bbiViewBgWhite.Checked = isWhite
        bbiViewBgDark.Checked = isDark
    End Sub

    Private Sub UpdateZoomButtons()
        ' The fit and actual-size buttons in both places are driven from the single
        ' _isPreviewActualSize flag.
        bbiPrevZoomFit.Checked = Not _isPreviewActualSize
        bbiPrevZoomActual.Checked = _isPreviewActualSize
        bbiViewZoomFit.Checked = Not _isPreviewActualSize
        bbiViewZoomActual.Checked = _isPreviewActualSize
    End Sub

    Private Sub SetPreviewBackgroundMode(mode As PreviewBackgroundMode)
        _previewBgMode = mode
        UpdatePreviewBgButtons()
        ' The background is baked into the composite bitmap, so changing the mode requires a
        ' re-render rather than just a repaint.
        RenderCompositedPreview()
    End Sub

    Private Sub SetPreviewZoomMode(actualSize As Boolean)
        _isPreviewActualSize = actualSize
        ' Actual size uses Clip at 100% zoom so pixels are not scaled; fit uses Zoom, and
        ' ZoomPercent is left untouched in that case.
        If actualSize Then
            picPreview.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Clip
            picPreview.Properties.ZoomPercent = 100
        Else
            picPreview.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        End If
        UpdateZoomButtons()
    End Sub

#End Region

#Region "Inspectorのデータ連携とオートセーブ"

    Private Sub bbiInspectorFavorite_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiInspectorFavorite.ItemClick
        If _currentSelectedAsset IsNot Nothing Then
            ToggleFavoriteForAssets(New AssetItem() {_currentSelectedAsset})
        End If
    End Sub

    Private Sub ToggleFavoriteForAssets(items As IEnumerable(Of AssetItem))
        Dim targetItems As List(Of AssetItem) = items.ToList()
        If targetItems.Count = 0 Then Return
        ' If every target is already a favourite, all are cleared; otherwise all are set. Example:
        ' three items with two favourites all become favourites, and three favourites all become
        ' non-favourites. The list is materialised first so All and the loop see the same items.
        Dim nextFav As Boolean = Not targetItems.All(Function(x) x.IsFavorite)
        For Each item As AssetItem In targetItems
            item.IsFavorite = nextFav
            _storage.SetFavorite(item.FilePath, nextFav)
        Next
        ' The inspector button is refreshed from the current asset, which may or may not be one of
        ' the toggled items.
        If _currentSelectedAsset IsNot Nothing Then UpdateFavoriteButtonStyle(_currentSelectedAsset.IsFavorite)
        wevAssets.RefreshData()
        ' A full re-filter is needed only when the grid is limited to favourites, because toggled
        ' items may now have to appear or disappear; otherwise RefreshData is enough.
        If chkFavoritesOnly.Checked OrElse (_activeTreeNode IsNot Nothing AndAlso _activeTreeNode.NodeKind = FolderNodeKind.Favorites) Then
            ApplyFiltersAndRefreshGrid(Nothing)
        End If
    End Sub

    Private Sub bbiInspectorCopyPath_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiInspectorCopyPath.ItemClick
        CopySelectedFilePaths()
    End Sub

    Private Sub txtMetaTags_EditValueChanged(sender As Object, e As EventArgs) Handles txtMetaTags.EditValueChanged
        ' Each keystroke restarts the timer, so tags are saved only after typing pauses.
        If _isSuppressingInspectorEvents OrElse _currentSelectedAsset Is Nothing Then Return
        lblMetaSaveState.Text = "編集中..."
        tmrTagSave.Stop()
        tmrTagSave.Start()
    End Sub

    Private Sub tmrTagSave_Tick(sender As Object, e As EventArgs) Handles tmrTagSave.Tick
        tmrTagSave.Stop()
        ' The debounced save does not rewrite the text box, so the caret and the partial input are
        ' not disturbed while the user types.
        SaveInspectorTags(normalizeInputText:=False, notifyStatusBar:=True, forceNotify:=False)
    End Sub

    Private Sub txtMetaTags_KeyDown(sender As Object, e As KeyEventArgs) Handles txtMetaTags.KeyDown
        ' Enter saves at once, normalises the text, and forces the saved message even if nothing
        ' changed. SuppressKeyPress keeps the key from reaching the editor.
        If e.KeyCode = Keys.Enter Then
            tmrTagSave.Stop()
            SaveInspectorTags(normalizeInputText:=True, notifyStatusBar:=True, forceNotify:=True)
            e.SuppressKeyPress = True
            e.Handled = True
        End If
    End Sub

    Private Sub txtMetaTags_Leave(sender As Object, e As EventArgs) Handles txtMetaTags.Leave
        tmrTagSave.Stop()
        ' Leaving the box saves and normalises the text, but reports only when the tags actually
        ' changed.
        SaveInspectorTags(normalizeInputText:=True, notifyStatusBar:=True, forceNotify:=False)
    End Sub

    ''' <summary>
    ''' Parses the box text and compares it with the stored list, ordinally and in order, so
    ''' reordering or a case change counts as a change. Only a real change is persisted, and the tag
    ''' dropdowns are rebuilt then, since the set of distinct tags may differ. Optional
    ''' normalisation replaces the text with the asset's canonical TagsText under suppression, so
    ''' the rewrite does not restart the debounce.
    ''' </summary>
    Private Sub SaveInspectorTags(normalizeInputText As Boolean, notifyStatusBar As Boolean, forceNotify As Boolean)
        If _isSuppressingInspectorEvents OrElse _currentSelectedAsset Is Nothing Then Return
        Dim parsedTags As List(Of String) = LibraryStorageService.ParseTagsInput(txtMetaTags.Text)
        ' A Nothing tag list on the asset is compared as an empty list.
        Dim oldTags As List(Of String) = If(_currentSelectedAsset.Tags, New List(Of String)())
        ' The count check short-circuits before SequenceEqual walks both lists.
        Dim isChanged As Boolean = (parsedTags.Count <> oldTags.Count) OrElse Not parsedTags.SequenceEqual(oldTags, StringComparer.Ordinal)
        If isChanged Then
            _currentSelectedAsset.Tags = parsedTags
            _currentSelectedAsset.NotifyTagsUpdated()
            _storage.SetTags(_currentSelectedAsset.FilePath, parsedTags)
            RefreshTagDropdowns()
        End If
        If normalizeInputText Then
            Dim canonicalText As String = _currentSelectedAsset.TagsText
            If Not String.Equals(If(txtMetaTags.Text, String.Empty), canonicalText, StringComparison.Ordinal) Then
                _isSuppressingInspectorEvents = True
                Try
                    txtMetaTags.Text = canonicalText
                    ' The caret is moved to the end of the rewritten text so the user can keep
                    ' typing.
                    txtMetaTags.SelectionStart = canonicalText.Length
                Finally
                    _isSuppressingInspectorEvents = False
                End Try
            End If
        End If
        If isChanged OrElse forceNotify Then
            lblMetaSaveState.Text = "タグを自動保存しました"
            If notifyStatusBar Then
                If _currentSelectedAsset.Tags.Count > 0 Then
                    SetStatusText("タグを自動保存しました: " & _currentSelectedAsset.TagsText)
                Else
                    SetStatusText("タグをクリアしました")
                End If
            End If
        ElseIf String.Equals(lblMetaSaveState.Text, "編集中...", StringComparison.Ordinal) Then
            lblMetaSaveState.Text = String.Empty
        End If
    End Sub

    Private Sub cmbQuickTagAdd_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbQuickTagAdd.SelectedIndexChanged
        ' Index 0 is the "既存タグから追加..." placeholder and -1 means no selection, so neither adds
        ' anything; the reset at the end also relies on this check.
        If _isSuppressingInspectorEvents OrElse _currentSelectedAsset Is Nothing OrElse cmbQuickTagAdd.SelectedIndex <= 0 Then Return
        tmrTagSave.Stop()
        Dim newTag As String = TryCast(cmbQuickTagAdd.SelectedItem, String)
        If Not String.IsNullOrWhiteSpace(newTag) Then
            Dim currentInputs As List(Of String) = LibraryStorageService.ParseTagsInput(txtMetaTags.Text)
            ' The duplicate check ignores case, so "Hero" is not added when "hero" is already
            ' typed. Otherwise the tag is appended, the box text is rebuilt with ", ", and the
            ' tags are saved with a forced message.
            If Not currentInputs.Any(Function(t) String.Equals(t, newTag, StringComparison.OrdinalIgnoreCase)) Then
                currentInputs.Add(newTag)
                _isSuppressingInspectorEvents = True
                Try
                    txtMetaTags.Text = String.Join(", ", currentInputs)
                Finally
                    _isSuppressingInspectorEvents = False
                End Try
                SaveInspectorTags(normalizeInputText:=True, notifyStatusBar:=True, forceNotify:=True)
            End If
        End If
        ' The combo always returns to the placeholder under suppression, so the same tag can be
        ' picked again and this reset does not re-enter the handler.
        _isSuppressingInspectorEvents = True
        Try
            cmbQuickTagAdd.SelectedIndex = 0
        Finally
            _isSuppressingInspectorEvents = False
        End Try
    End Sub

    Private Sub memMetaNotes_EditValueChanged(sender As Object, e As EventArgs) Handles memMetaNotes.EditValueChanged
        ' This is the same debounce pattern as the tag box, using its own timer.
        If _isSuppressingInspectorEvents OrElse _currentSelectedAsset Is Nothing Then Return
        lblMetaSaveState.Text = "編集中..."
        tmrMemoSave.Stop()
        tmrMemoSave.Start()
    End Sub

    Private Sub memMetaNotes_Leave(sender As Object, e As EventArgs) Handles memMetaNotes.Leave
        SavePendingInspectorMemoImmediate()
    End Sub

    Private Sub tmrMemoSave_Tick(sender As Object, e As EventArgs) Handles tmrMemoSave.Tick
        tmrMemoSave.Stop()
        SavePendingInspectorMemoImmediate()
    End Sub

    ''' <summary>
    ''' Used before the focused asset changes and before batch rename. Tags are saved quietly
    ''' without rewriting the text. The memo save stops its own timer and still reports to the
    ''' status bar.
    ''' </summary>
    Private Sub SavePendingInspectorChangesImmediate()
        tmrTagSave.Stop()
        SaveInspectorTags(normalizeInputText:=False, notifyStatusBar:=False, forceNotify:=False)
        SavePendingInspectorMemoImmediate()
    End Sub

    ''' <summary>
    ''' Both memos are trimmed before the ordinal comparison, so "note " against "note" counts as
    ''' unchanged. Saved memos are stored trimmed, but the text box itself is not rewritten.
    ''' </summary>
    Private Sub SavePendingInspectorMemoImmediate()
        tmrMemoSave.Stop()
        If _isSuppressingInspectorEvents OrElse _currentSelectedAsset Is Nothing Then Return
        Dim newMemo As String = (If(memMetaNotes.Text, String.Empty)).Trim()
        Dim oldMemo As String = (If(_currentSelectedAsset.Memo, String.Empty)).Trim()
        If Not String.Equals(oldMemo, newMemo, StringComparison.Ordinal) Then
            _currentSelectedAsset.Memo = newMemo
            _storage.SetMemo(_currentSelectedAsset.FilePath, newMemo)
            lblMetaSaveState.Text = "メモを自動保存しました"
            SetStatusText("メモを自動保存しました")
        ElseIf String.Equals(lblMetaSaveState.Text, "編集中...", StringComparison.Ordinal) Then
            lblMetaSaveState.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds both tag combos from the storage's distinct tags, each with a placeholder at index
    ''' 0. Both suppression flags are held so the selection changes made here are ignored by the
    ''' filter and inspector handlers.
    ''' </summary>
    Private Sub RefreshTagDropdowns()
        Dim activeTags As List(Of String) = _storage.GetAllDistinctTags()
        Dim selectedTag As String = GetSelectedTagFilter()
        _isSuppressingFilterEvents = True
        _isSuppressingInspectorEvents = True
        Try
            cmbTagFilter.Properties.Items.BeginUpdate()
            cmbTagFilter.Properties.Items.Clear()
            cmbTagFilter.Properties.Items.Add("タグ: すべて")
            For Each t As String In activeTags
                cmbTagFilter.Properties.Items.Add(t)
            Next
            cmbTagFilter.Properties.Items.EndUpdate()
            ' The previous filter tag is reselected by exact text; if no asset uses it any more,
            ' IndexOf returns -1 and the filter falls back to "タグ: すべて".
            If Not String.IsNullOrEmpty(selectedTag) Then
                Dim matchIdx As Integer = cmbTagFilter.Properties.Items.IndexOf(selectedTag)
                cmbTagFilter.SelectedIndex = If(matchIdx >= 0, matchIdx, 0)
            Else
                cmbTagFilter.SelectedIndex = 0
            End If
            cmbQuickTagAdd.Properties.Items.BeginUpdate()
            cmbQuickTagAdd.Properties.Items.Clear()
            cmbQuickTagAdd.Properties.Items.Add("既存タグから追加...")
            For Each t As String In activeTags
                cmbQuickTagAdd.Properties.Items.Add(t)
            Next
            cmbQuickTagAdd.Properties.Items.EndUpdate()
            cmbQuickTagAdd.SelectedIndex = 0
        Finally
            _isSuppressingFilterEvents = False
            _isSuppressingInspectorEvents = False
        End Try
    End Sub

#End Region

#Region "メニューイベント制御とコマンド配線"

    Private Sub bsiMenuFile_Popup(sender As Object, e As EventArgs) Handles bsiMenuFile.Popup
        SyncAssetCommandStates()
        ' Menus resync their command states each time they open. Opening the active folder is
        ' enabled only for a physical folder that still exists on disk.
        bbiOpenActiveFolder.Enabled = _activeTreeNode IsNot Nothing AndAlso _activeTreeNode.IsPhysicalFolder AndAlso Directory.Exists(_activeTreeNode.FullPath)
    End Sub

    Private Sub bsiMenuEdit_Popup(sender As Object, e As EventArgs) Handles bsiMenuEdit.Popup
        SyncAssetCommandStates()
        UpdateUndoButtonState()
    End Sub

    Private Sub bsiMenuTools_Popup(sender As Object, e As EventArgs) Handles bsiMenuTools.Popup
        SyncAssetCommandStates()
    End Sub

    Private Sub bbiAddLibrary_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAddLibrary.ItemClick
        AddLibraryFolderFromDialog()
    End Sub

    ''' <summary>
    ''' Cancelling or choosing a blank path does nothing. AddLibraryFolder returning False is
    ''' reported as an existing registration. On success the tree is rebuilt, given the chosen path,
    ''' and the focused node's contents are reloaded.
    ''' </summary>
    Private Sub AddLibraryFolderFromDialog()
        Using dialog As New XtraFolderBrowserDialog()
            dialog.Description = "ライブラリとして登録する素材フォルダを選択してください"
            If dialog.ShowDialog(Me) = DialogResult.OK AndAlso Not String.IsNullOrWhiteSpace(dialog.SelectedPath) Then
                If _storage.AddLibraryFolder(dialog.SelectedPath, Nothing) Then
                    RebuildFolderTree(dialog.SelectedPath)
                    Dim displayName = Path.GetFileName(LibraryStorageService.NormalizePathKey(dialog.SelectedPath))
                    ' When the file name taken from the normalised path comes out blank, a generic
                    ' label is shown instead.
                    SetStatusText("ライブラリを追加しました: " & If(String.IsNullOrWhiteSpace(displayName), "選択フォルダ", displayName))
                    Dim focusedNode As FolderTreeNode = GetFocusedTreeNodeData()
                    If focusedNode IsNot Nothing Then LoadSelectedTreeNodeAsync(focusedNode)
                Else
                    XtraMessageBox.Show(Me, "このフォルダはすでにライブラリまたはインボックスとして登録されています。", "情報", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End Using
    End Sub

    Private Sub ChangeInboxFolder()
        Using dialog As New XtraFolderBrowserDialog()
            dialog.Description = "「インボックス」として使用する受皿フォルダを選択してください"
            ' The dialog starts at the current inbox only if that folder still exists.
            If Directory.Exists(_storage.Config.InboxPath) Then dialog.SelectedPath = _storage.Config.InboxPath
            If dialog.ShowDialog(Me) = DialogResult.OK AndAlso Not String.IsNullOrWhiteSpace(dialog.SelectedPath) Then
                ' The inbox path is stored normalised and saved at once. Unlike adding a library,
                ' no duplicate-registration check is made here.
                _storage.Config.InboxPath = LibraryStorageService.NormalizePathKey(dialog.SelectedPath)
                _storage.SaveConfig()
                RebuildFolderTree(_storage.Config.InboxPath)
                SetStatusText("インボックスフォルダを変更しました")
                Dim focusedNode As FolderTreeNode = GetFocusedTreeNodeData()
                If focusedNode IsNot Nothing Then LoadSelectedTreeNodeAsync(focusedNode)
            End If
        End Using
    End Sub

    Private Sub bbiOpenActiveFolder_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiOpenActiveFolder.ItemClick
        OpenActiveFolderInExplorer()
    End Sub

    Private Sub bsiActiveFolderPath_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bsiActiveFolderPath.ItemClick
        OpenActiveFolderInExplorer()
    End Sub

    Private Sub OpenActiveFolderInExplorer()
        ' Virtual nodes and folders missing from disk are ignored silently.
        If _activeTreeNode IsNot Nothing AndAlso _activeTreeNode.IsPhysicalFolder AndAlso Directory.Exists(_activeTreeNode.FullPath) Then
            WebMarkupHelper.OpenFolderInExplorer(_activeTreeNode.FullPath)
        End If
    End Sub

    Private Sub bbiExit_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiExit.ItemClick
        Close()
    End Sub

    Private Sub bbiBatchRename_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiBatchRename.ItemClick
        OpenBatchRenameDialog()
    End Sub

    Private Sub OpenBatchRenameDialog()
        If _isOperationBusy Then
            ShowOperationBusyMessage()
            Return
        End If

        ' An empty grid is reported, not treated as an empty batch.
        If _displayedItems.Count = 0 Then
            XtraMessageBox.Show(Me, "対象の画像を選択するか、先に画像を取り込んでください。", "一括リネーム", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim targets = GetSelectedAssets()
        ' With at most one asset selected and more than one shown, every displayed item is renamed
        ' instead. Example: 1 of 10 selected renames all 10, and 3 selected renames just those 3.
        If targets.Count <= 1 AndAlso _displayedItems.Count > 1 Then
            targets = _displayedItems.ToList()
        End If

        ' Pending inspector edits are saved before renaming, because the storage calls key on
        ' FilePath, which the rename may change.
        SavePendingInspectorChangesImmediate()

        Using renameForm As New BatchRenameForm(targets, _renameService, _storage, _thumbnailService)
            renameForm.ShowDialog(Me)
            ' Undo state is refreshed after the dialog closes whatever the outcome, and the view
            ' reloads only if files were actually changed.
            UpdateUndoButtonState()
            If renameForm.HasModifiedFiles Then
                RefreshCurrentViewAsync(False)
            End If
        End Using
    End Sub

    Private Sub UpdateUndoButtonState()
        ' Undo is disabled while an operation is busy, even when history exists; the hint shows
        ' the next undo's description.
        bbiUndoRename.Enabled = _renameService.CanUndo AndAlso Not _isOperationBusy
        bbiUndoRename.Hint = If(_renameService.CanUndo, "直前の一括リネームを元に戻す: " & _renameService.PeekUndoDescription(), "元に戻せる一括リネーム履歴はありません")
    End Sub

    Private Sub bbiExportWebp_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiExportWebp.ItemClick
        OpenWebpExportDialog()
    End Sub

    Private Sub OpenWebpExportDialog()
        If _isOperationBusy Then
            ShowOperationBusyMessage()
            Return
        End If

        Dim targets = GetSelectedAssets()
        ' WebP export needs an explicit selection, with no fallback to all displayed items. The
        ' message tells apart an empty grid from a missing selection.
        If targets.Count = 0 Then
            Dim message As String = If(_displayedItems.Count = 0, "対象の画像を選択するか、先に画像を取り込んでください。", "WebPで書き出す画像を1枚以上選択してください。")
            XtraMessageBox.Show(Me, message, "WebP別名書き出し", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim filePaths As List(Of String) = targets.Select(Function(x) x.FilePath).ToList()

        Using exportForm As New WebpExportForm(filePaths, _thumbnailService.Decoder)
            exportForm.ShowDialog(Me)
            ' The status is reported and the view refreshed only when at least one file was
            ' written.
            If exportForm.TotalSucceededCount > 0 Then
                SetStatusText(String.Format(CultureInfo.InvariantCulture, "WebP別名書き出し完了: {0}件", exportForm.TotalSucceededCount))
                RefreshCurrentViewAsync(False)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Both checkerboard buttons, in the preview toolbar and the view menu, share this handler.
    ''' </summary>
    Private Sub bbiViewBgChecker_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiViewBgChecker.ItemClick, bbiPrevBgChecker.ItemClick
        SetPreviewBackgroundMode(PreviewBackgroundMode.Checkerboard)
    End Sub

#End Region
End Class
