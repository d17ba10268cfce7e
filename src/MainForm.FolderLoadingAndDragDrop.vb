' Loads the selected tree node's images into the asset grid, fills in missing thumbnails in
' parallel, and handles dragging assets out to other programs and dropping files in from them.
' LoadSelectedTreeNodeAsync cancels any earlier load through _folderLoadCts, scans the folder or
' the favorites, reuses thumbnails already in memory, and passes the displayed items that still
' lack one to LoadThumbnailsInBackgroundAsync. Workers there are throttled by
' _thumbnailConcurrencyGate and queue finished items in _dirtyThumbItems, which tmrThumbUiFlush
' repaints in batches. _runningThumbnailPasses counts overlapping passes, so the timer keeps
' running while any pass is still working.
Option Strict On
Option Explicit On

Imports System.Threading
Imports WebAssetVault.Models
Imports WebAssetVault.Services

Partial Public Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    Private Async Function LoadSelectedTreeNodeAsync(nodeData As FolderTreeNode) As Task
        ' Pending inspector edits are saved before ClearSelectedInspector runs below, because
        ' clearing first would drop them.
        SavePendingInspectorChangesImmediate()

        ' Cancelling the previous token stops its scan and thumbnail workers, so a slow older
        ' folder cannot overwrite this one's items.
        CancelTokenSourceSafe(_folderLoadCts)
        _folderLoadCts = New CancellationTokenSource()
        Dim ct = _folderLoadCts.Token

        _activeTreeNode = nodeData
        If nodeData.NodeKind = FolderNodeKind.Favorites Then
            SetActiveFolderStatusText("表示中：お気に入り一覧（★）", String.Empty)
        Else
            SetActiveFolderStatusText("表示中：" & nodeData.DisplayName, nodeData.FullPath)
        End If
        ClearSelectedInspector()
        ClearAndDisposeAssetItems()

        ' An unreachable folder still refreshes the grid with the now-empty item list, so items
        ' from the previous node do not linger.
        If nodeData.IsUnavailable Then
            ApplyFiltersAndRefreshGrid(Nothing)
            SetStatusText("このライブラリのフォルダが応答しません（NAS の電源やネットワークの切断など）。接続を確認してから「更新」(F5) を押してください。")
            Return
        End If

        SetStatusText("フォルダ内の画像をスキャンしています...")

        Try
            Dim scannedItems As List(Of AssetItem)
            If nodeData.NodeKind = FolderNodeKind.Favorites Then
                scannedItems = Await _scanner.ScanFavoritesAsync(_storage, ct)
            Else
                scannedItems = Await _scanner.ScanDirectoryAsync(nodeData.FullPath, _storage, ct)
            End If

            ' The scan may finish after another node was selected; stopping here keeps
            ' _allFolderItems from being replaced, and the cancellation is swallowed by the empty
            ' Catch below.
            ct.ThrowIfCancellationRequested()

            For Each item In scannedItems
                ' measured starts empty, and its size is copied to the item only when it is valid.
                Dim measured = ImageDimensions.Empty
                Dim cachedThumb = _thumbnailService.TryGetMemoryThumbnail(
                    item.FilePath,
                    item.FileSizeBytes,
                    item.LastWriteTimeUtc,
                    measured)

                If cachedThumb IsNot Nothing Then
                    item.ThumbnailImage = cachedThumb
                    item.IsThumbnailLoaded = True
                    If measured.IsValid Then
                        item.Width = measured.Width
                        item.Height = measured.Height
                    End If
                Else
                    ' Items without a cached thumbnail share one loading placeholder until the
                    ' background pass replaces it.
                    item.ThumbnailImage = _sharedLoadingPlaceholder
                End If
            Next

            _allFolderItems = scannedItems
            ApplyFiltersAndRefreshGrid(Nothing)

            ' _displayedItems is read after the filter refresh, so only visible items get
            ' thumbnails here; when none are missing, the count reported is that of all scanned
            ' items.
            Dim unloaded = _displayedItems.Where(Function(item) Not item.IsThumbnailLoaded).ToList()
            If unloaded.Count > 0 Then
                Await LoadThumbnailsInBackgroundAsync(unloaded, ct)
            Else
                SetStatusText(String.Format(System.Globalization.CultureInfo.InvariantCulture,
                                       "読み込み完了（{0}件）", _allFolderItems.Count))
            End If
        Catch ex As OperationCanceledException
        Catch ex As Exception
            SetStatusText("フォルダ読み込みエラー: " & ex.Message)
        End Try
    End Function

    Private Async Function LoadThumbnailsInBackgroundAsync(targets As List(Of AssetItem), ct As CancellationToken) As Task

        If targets Is Nothing OrElse targets.Count = 0 Then Return

        ' The flush timer starts before any worker, so finished thumbnails appear in batches while
        ' the pass is still running.
        tmrThumbUiFlush.Start()
        _runningThumbnailPasses += 1
        Dim total = targets.Count

        SetMainProgressVisible(True, "サムネイルを生成しています...", 0)

        Try
            ' One task per target; the semaphore, not the list size, limits how many decode at the
            ' same time.
            Dim workers As New List(Of Task)(total)

            For Each target In targets
                workers.Add(Task.Run(Async Function()
                                         ' The wait sits outside Try, so a wait cancelled by ct
                                         ' throws without reaching the Finally that releases a
                                         ' slot it never took.
                                         Await _thumbnailConcurrencyGate.WaitAsync(ct).ConfigureAwait(False)
                                         Try
                                             Dim result = Await _thumbnailService.GetThumbnailAsync(
                                                 target.FilePath,
                                                 target.FileSizeBytes,
                                                 target.LastWriteTimeUtc,
                                                 ct).ConfigureAwait(False)
                                             ' A failed result leaves thumb as Nothing, but the
                                             ' source dimensions are still taken from the result.
                                             Dim thumb = If(result.Success, result.ImageData, Nothing)
                                             Dim measured = New ImageDimensions With {.Width = result.SourceWidth, .Height = result.SourceHeight}

                                             ' Once cancelled, the item stays unloaded and is not
                                             ' queued; the Finally still releases the semaphore
                                             ' slot.
                                             If ct.IsCancellationRequested Then Return

                                             ' The lock is shared with the UI flush. Items are
                                             ' queued here and repainted in batches by
                                             ' tmrThumbUiFlush, not one by one. A failed decode
                                             ' gets the shared error placeholder and counts as
                                             ' loaded, so it is not queued again.
                                             SyncLock _thumbnailUiFlushLock
                                                 target.ThumbnailImage = If(thumb, _sharedErrorPlaceholder)
                                                 target.HasDecodeError = thumb Is Nothing
                                                 target.DecodeErrorMessage = If(thumb Is Nothing, result.ErrorMessage, String.Empty)
                                                 target.IsThumbnailLoaded = True

                                                 If measured.IsValid Then
                                                     target.Width = measured.Width
                                                     target.Height = measured.Height
                                                 End If

                                                 _dirtyThumbItems.Enqueue(target)
                                             End SyncLock

                                         Catch ex As Exception
                                             ' Errors are written to the status bar and not
                                             ' rethrown, so one bad file does not fault
                                             ' Task.WhenAll for the rest.
                                             SetStatusText("[サムネイル生成エラー] " & target.FileName & " : " & ex.Message)
                                         Finally
                                             _thumbnailConcurrencyGate.Release()
                                         End Try
                                     End Function, ct))
            Next

            ' Tasks cancelled before they start make WhenAll throw OperationCanceledException,
            ' which the empty Catch absorbs.
            Await Task.WhenAll(workers)

        Catch ex As OperationCanceledException
        Finally
            ' The final flush picks up items queued after the timer's last tick. It also runs on
            ' cancellation. A cancelled pass that ends while a newer one runs leaves the timer and
            ' the progress to that pass.
            FlushDirtyThumbnailRows()
            ' Only the last pass to finish stops the timer and reports completion.
            _runningThumbnailPasses -= 1
            If _runningThumbnailPasses = 0 Then
                tmrThumbUiFlush.Stop()
                ShowThumbnailLoadCompleted()
            End If
        End Try
    End Function

    Private Async Sub EmptyOverlay_Click(sender As Object, e As EventArgs) Handles pnlEmptyOverlay.Click, lblEmptyIcon.Click, lblEmptyTitle.Click, lblEmptyActionHint.Click, lblEmptySubtitle.Click

        ' When the overlay is not in its clickable state, clicks on it and its labels do nothing.
        If Not _isEmptyOverlayClickable Then Return
        Await ImportFilesFromDialogAsync()
    End Sub

    Private Async Sub wevAssets_MouseMove(sender As Object, e As MouseEventArgs) Handles wevAssets.MouseMove

        ' A drag begins only while the left button is held and a drag candidate is pending.
        If Not _assetDragCandidate OrElse e.Button <> MouseButtons.Left Then Return

        Dim dragSize = SystemInformation.DragSize
        ' With a DragSize of 4 by 4, a move of 3 px in X and 2 px in Y returns here, while 4 px in
        ' either direction starts the drag.
        If Math.Abs(e.X - _assetDragStartPoint.X) < dragSize.Width AndAlso
           Math.Abs(e.Y - _assetDragStartPoint.Y) < dragSize.Height Then
            Return
        End If

        ' Clearing the candidate stops later moves in the same press from starting a second drag;
        ' both row handles go back to the Integer.MinValue sentinel.
        _assetDragCandidate = False
        _pendingSingleSelectRowHandle = Integer.MinValue
        _clickRowHandle = Integer.MinValue

        Dim selectedItems = GetSelectedAssets()
        ' Paths missing on disk are dropped, and the drag is abandoned if none remain.
        Dim selectedPaths = selectedItems.Select(Function(item) item.FilePath).Where(Function(path) IO.File.Exists(path)).ToArray()
        If selectedPaths.Length <= 0 Then Return

        Dim dragMode = GetCurrentDragOutTransferMode()

        Dim data As New DataObject()
        data.SetData(DataFormats.FileDrop, selectedPaths)
        ' The private format lets this form's own drop handlers recognise its assets;
        ' CenterPane_DragDrop ignores drops that carry it.
        data.SetData(InternalAssetPathsFormat, selectedPaths)

        ' The shell's Preferred DropEffect format holds a 4-byte integer, where 2 asks the target
        ' to move and 1 to copy.
        Dim preferredDropEffect As Integer = If(dragMode = DropTransferMode.Move, 2, 1)
        Dim preferredStream As New IO.MemoryStream(BitConverter.GetBytes(preferredDropEffect))
        data.SetData("Preferred DropEffect", preferredStream)

        Dim allowedEffects = If(dragMode = DropTransferMode.Move, DragDropEffects.Move Or DragDropEffects.Copy, DragDropEffects.Copy)
        ' The flag is reset before the modal DoDragDrop and read after it returns; when set, the
        ' drop was handled inside the form and no cleanup happens here.
        _internalAssetDropHandled = False
        Dim result = grdAssets.DoDragDrop(data, allowedEffects)
        preferredStream.Dispose()

        Dim handledInternally = _internalAssetDropHandled
        _internalAssetDropHandled = False

        If handledInternally Then Return
        ' Cleanup runs when the mode is Move or the target reports a move.
        If dragMode <> DropTransferMode.Move AndAlso result <> DragDropEffects.Move Then Return

        Dim removedCount = 0
        ' Only files now gone from disk count as moved; their metadata and cached thumbnails are
        ' discarded, and files still present, because they were copied or declined, are kept.
        For Each filePath In selectedPaths
            If IO.File.Exists(filePath) Then Continue For
            _storage.RemoveFileMetadata(filePath)
            _thumbnailService.InvalidateFile(filePath)
            removedCount += 1
        Next

        If removedCount <= 0 Then Return

        SetStatusText(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}件の画像を外部へ移動しました。", removedCount))
        ' The view is reloaded so the moved files leave the grid.
        Await RefreshCurrentViewAsync(False)
    End Sub

    ' ------------------------------------------------------------
    '  外部からのドロップ（Explorer / ブラウザ / 他ソフト）
    '  修飾キー（Shift=移動 / Ctrl=コピー）を優先し、
    '  未指定なら現在の既定の操作に従う。
    ' ------------------------------------------------------------
    Private Async Sub CenterPane_DragDrop(sender As Object, e As DragEventArgs) Handles pnlGridHost.DragDrop,
        grdAssets.DragDrop,
        pnlEmptyOverlay.DragDrop,
        lblEmptyIcon.DragDrop,
        lblEmptyTitle.DragDrop,
        lblEmptyActionHint.DragDrop,
        lblEmptySubtitle.DragDrop

        ' Drags that started inside this form are left to their own handlers, so they are not
        ' imported as external files.
        If e.Data.GetDataPresent(InternalAssetPathsFormat) OrElse e.Data.GetDataPresent(InternalTreeFolderFormat) Then Return

        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then Return
        Dim droppedPaths = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
        If droppedPaths Is Nothing OrElse droppedPaths.Length = 0 Then Return

        Dim targetDirectory = ResolveActiveImportDirectory()
        Dim transferMode = GetCurrentDropTransferMode()

        ' KeyState bit 4 is Shift and bit 8 is Ctrl; Shift is tested first, so holding both keys
        ' moves.
        If (e.KeyState And 4) = 4 Then
            transferMode = DropTransferMode.Move
        ElseIf (e.KeyState And 8) = 8 Then
            transferMode = DropTransferMode.Copy
        End If
        Await ImportPathsIntoDirectoryAsync(droppedPaths, targetDirectory, transferMode)
    End Sub

End Class
