' Imports dropped paths into a folder, copies the selected assets to the clipboard as HTML img
' markup or as a decoded image, and loads the inspector preview for the current selection. The
' import runs under the shared busy flag and _operationCts, reports progress through
' UpdateOperationProgress, and then rebuilds the folder tree and reloads the focused node. Preview
' loads use their own _previewLoadCts, which each new load cancels and replaces. A decoded preview
' is shown only while its path still matches _currentSelectedAsset; when a load is cancelled or
' stale, its bitmap is disposed here.
Option Strict On
Option Explicit On

Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports WebAssetVault.Models
Imports WebAssetVault.Services

Partial Public Class MainForm
    Inherits XtraForm

    Private Async Function ImportPathsIntoDirectoryAsync(paths As IEnumerable(Of String), targetDirectory As String, mode As DropTransferMode) As Task

        ' Only one long operation may run at a time. A second call shows the busy message and
        ' returns without touching the running operation's token source.
        If _isOperationBusy Then
            ShowOperationBusyMessage()
            Return
        End If

        SetOperationBusy(True)
        _operationCts = New CancellationTokenSource
        SetMainProgressVisible(True, "画像素材を取り込んでいます...", 0)
        ' The Progress is created on the UI thread, so UpdateOperationProgress callbacks are
        ' posted back to that thread through the captured synchronization context.
        Dim progress = New Progress(Of OperationProgressInfo)(AddressOf UpdateOperationProgress)

        Try
            Dim summary = Await _transferService.ImportDroppedPathsAsync(paths, targetDirectory, mode, _storage, _thumbnailService, progress, _operationCts.Token)
            ' If a close was requested while the import ran, the status text, warnings and tree
            ' refresh are skipped. Finally still clears the busy state and calls
            ' CloseIfPendingAfterOperation.
            If _closeAfterOperation Then
                Exit Try
            End If

            Dim modeText = If(mode = DropTransferMode.Move, "移動", "コピー")
            Dim completionText = String.Format(CultureInfo.InvariantCulture, "取り込み完了（{0}）: {1}件 / スキップ {2}件", modeText, summary.TransferredPaths.Count, summary.SkippedCount)
            SetStatusText(completionText)

            If summary.FailedMessages.Count > 0 Then
                ' Only the first eight failure messages are listed. For example, 20 failures
                ' produce an eight-line warning.
                Dim detail = String.Join(Environment.NewLine, summary.FailedMessages.Take(8))
                XtraMessageBox.Show(Me, $"一部のファイルを取り込めませんでした:{Environment.NewLine}{detail}", "取り込み警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            ' The tree is rebuilt around the target directory, and the focused node is then
            ' reloaded so the imported files appear.
            RebuildFolderTree(targetDirectory)
            Dim focusedNode = GetFocusedTreeNodeData()
            If focusedNode IsNot Nothing Then
                Await LoadSelectedTreeNodeAsync(focusedNode)
            End If

            ' The completion text is set again after the node reload so that it is the status left
            ' visible.
            SetStatusText(completionText)
        Catch ex As Exception
            XtraMessageBox.Show(Me, $"取り込み処理中にエラーが発生しました: {ex.Message}", "取り込みエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            SetOperationBusy(False)
            CancelTokenSourceSafe(_operationCts)
            ' The progress display is hidden but keeps whatever caption the status bar currently
            ' shows.
            SetMainProgressVisible(False, bsiStatusText.Caption, 0)
            CloseIfPendingAfterOperation()
        End Try
    End Function

    Private Async Sub bbiAssetCopyImgTag_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiAssetCopyImgTag.ItemClick
        Await CopySelectedHtmlImgTagsAsync()
    End Sub

    Private Async Sub bbiAssetCopyImage_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiAssetCopyImage.ItemClick
        Await CopySelectedImageToClipboardAsync()
    End Sub

    Private Async Function CopySelectedHtmlImgTagsAsync() As Task
        Dim selectedAssets = GetSelectedAssets()
        If selectedAssets.Count = 0 Then
            Return
        End If

        ' The list is sized to the selection and holds path, width and height in selection order.
        Dim tuples = New List(Of Tuple(Of String, Integer, Integer))(selectedAssets.Count)

        For Each asset In selectedAssets
            ' Width/Height が既に取得済みならそのまま使用
            Dim w = asset.Width
            Dim h = asset.Height

            ' Width/Height が 0 の場合はサムネイルサービスから寸法だけ取得（フルデコード回避）
            If w <= 0 OrElse h <= 0 Then
                Dim dims = Await _thumbnailService.GetDimensionsAsync(asset.FilePath, CancellationToken.None)
                If dims.IsValid Then
                    w = dims.Width
                    h = dims.Height
                    ' Writing the measured size back to the asset lets later copies skip the
                    ' lookup. If the dimensions are invalid, the non-positive values still go into
                    ' the tuple.
                    asset.Width = w
                    asset.Height = h
                End If
            End If

            tuples.Add(Tuple.Create(asset.FilePath, w, h))
        Next

        Dim html = WebMarkupHelper.BuildImgTags(tuples)
        ' The status changes only when the clipboard copy reports success; a failed copy leaves
        ' the status unchanged.
        If WebMarkupHelper.CopyTextToClipboard(html) Then
            SetStatusText(String.Format(CultureInfo.InvariantCulture, "HTML <img> タグをコピーしました（{0}件）", selectedAssets.Count))
        End If
    End Function

    Private Async Function CopySelectedImageToClipboardAsync() As Task
        Dim selectedAssets = GetSelectedAssets()
        If selectedAssets.Count = 0 Then
            Return
        End If

        ' Only the first selected asset is copied, even when several are selected.
        Dim item = selectedAssets(0)
        ' A missing file returns quietly, with no status or message.
        If Not File.Exists(item.FilePath) Then
            Return
        End If

        SetStatusText("画像をクリップボードへコピーしています...")
        Try
            ' This decode passes 4096 where the preview passes 1600, and it cannot be cancelled.
            Dim result = Await _thumbnailService.DecodePreviewAsync(item.FilePath, 4096, CancellationToken.None)
            If result IsNot Nothing AndAlso result.Success AndAlso result.ImageData IsNot Nothing Then
                ' Using disposes the decoded bitmap after the clipboard attempt, whether or not
                ' the copy succeeded.
                Using bitmap = result.ImageData
                    If WebMarkupHelper.CopyImageToClipboard(bitmap) Then
                        SetStatusText("画像をクリップボードへコピーしました: " & item.FileName)
                    Else
                        SetStatusText("クリップボードへの画像コピーに失敗しました")
                    End If
                End Using
            Else
                Dim errorMessage = If(result IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(result.ErrorMessage), result.ErrorMessage, "画像のデコードに失敗しました。")
                XtraMessageBox.Show(Me, errorMessage, "画像コピーエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                SetStatusText("画像コピーに失敗しました")
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, "画像のコピーに失敗しました: " & ex.Message, "画像コピーエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            SetStatusText("画像コピーに失敗しました")
        End Try
    End Function

    Private Async Function LoadSelectedPreviewAsync(item As AssetItem) As Task

        ' Cancelling the previous load first means that, after rapid selection changes, only the
        ' newest load holds a live token.
        CancelTokenSourceSafe(_previewLoadCts)
        _previewLoadCts = New CancellationTokenSource
        Dim loadToken = _previewLoadCts.Token
        Dim targetAssetPath = item.FilePath

        Try
            Dim result = Await _thumbnailService.DecodePreviewAsync(targetAssetPath, 1600, loadToken)

            ' After the await, a cancelled load or a disposed form will not show the image, so it
            ' is disposed here.
            If loadToken.IsCancellationRequested OrElse IsDisposed Then
                result?.ImageData?.Dispose()
                Return
            End If

            ' The selection may have moved to another asset during decoding. Paths are compared
            ' case-insensitively, and a mismatch discards the result.
            If _currentSelectedAsset Is Nothing OrElse Not String.Equals(_currentSelectedAsset.FilePath, targetAssetPath, StringComparison.OrdinalIgnoreCase) Then
                result?.ImageData?.Dispose()
                Return
            End If

            If result IsNot Nothing AndAlso result.Success AndAlso result.ImageData IsNot Nothing Then
                ' デコード済みのソース寸法で AssetItem / インスペクターを即時更新
                If result.SourceWidth > 0 AndAlso result.SourceHeight > 0 Then
                    ' The source dimensions, not the preview's size, are stored so that the
                    ' inspector shows the real image size.
                    item.Width = result.SourceWidth
                    item.Height = result.SourceHeight
                    UpdateInspectorMetadataLabels(item)
                End If
                ' The decoded bitmap is handed on here and is not disposed in this method.
                SetRawPreviewBitmapAndRender(result.ImageData)
            Else
                ' On a failed decode, the old preview is cleared and the error text appears
                ' through NullText.
                DisposeCurrentPreviewBitmaps()
                picPreview.Image = Nothing
                picPreview.Properties.NullText = If(result IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(result.ErrorMessage), result.ErrorMessage, "プレビューを表示できませんでした")
            End If
        Catch ex As OperationCanceledException
        Catch ex As Exception
            ' Cancellation is absorbed by the empty catch above, so only real errors reach this
            ' block and replace the preview with the message.
            DisposeCurrentPreviewBitmaps()
            picPreview.Image = Nothing
            picPreview.Properties.NullText = "プレビュー読込エラー: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' The inspector button shares the grid routine, so it copies tags for every selected asset,
    ''' not just the previewed one.
    ''' </summary>
    Private Async Sub bbiInspectorCopyImgTag_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiInspectorCopyImgTag.ItemClick
        Await CopySelectedHtmlImgTagsAsync()
    End Sub
End Class
