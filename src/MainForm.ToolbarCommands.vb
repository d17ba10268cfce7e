' Handles the main form's toolbar commands: importing picked image files, opening the settings
' dialog, undoing the last bulk rename and refreshing the view. Import and undo do nothing while
' _isOperationBusy is set. The undo path sets the busy flag, creates a cancellation source and
' shows progress. Its Finally block reverses all three and then honours any pending close.
' Settings and undo both reload the view through RefreshCurrentViewAsync, which restores the
' previous folder or Favorites focus before reloading the focused node.
Option Strict On

Imports System.Runtime.CompilerServices
Imports System.Globalization
Imports System.Threading
Imports DevExpress.Utils.Menu
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports WebAssetVault.Models
Imports WebAssetVault.Services

Partial Public Class MainForm
    Inherits XtraForm

#Region "Toolbar Events"

    Private Async Sub bbiImportFiles_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiImportFiles.ItemClick
        Await ImportFilesFromDialogAsync()
    End Sub

    Private Async Function ImportFilesFromDialogAsync() As Task
        ' Import shows a busy message when another operation runs, unlike undo, which returns
        ' silently.
        If _isOperationBusy Then
            ShowOperationBusyMessage()
            Return
        End If

        Using dialog As New XtraOpenFileDialog()
            ' The dialog title tells the user whether picked files will be moved out of their
            ' original location or copied.
            dialog.Title = If(
                GetCurrentDropTransferMode() = DropTransferMode.Move,
                "取り込む画像素材を選択してください（取込: 移動 — 元の場所から移動します）",
                "取り込む画像素材を選択してください（取込: コピー）")
            dialog.Multiselect = True
            dialog.Filter = "対応画像ファイル|*.webp;*.avif;*.svg;*.png;*.jpg;*.jpeg;*.gif;*.bmp;*.ico|すべてのファイル|*.*"
            ' A cancelled dialog, a null file list or an empty selection all end without
            ' importing.
            If dialog.ShowDialog(Me) <> DialogResult.OK OrElse dialog.FileNames Is Nothing OrElse dialog.FileNames.Length <= 0 Then
                Return
            End If

            Await ImportPathsIntoDirectoryAsync(dialog.FileNames, ResolveActiveImportDirectory(), GetCurrentDropTransferMode())
        End Using
    End Function

    Private Async Sub bbiSettings_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiSettings.ItemClick
        ' Pending inspector edits are saved before the dialog opens.
        SavePendingInspectorChangesImmediate()

        Using dialog As New SettingsDialog(_storage, _thumbnailService)
            ' A cancelled dialog may still have cleared the thumbnail cache, so the view is
            ' reloaded and the deleted file count is reported in that case.
            If dialog.ShowDialog(Me) <> DialogResult.OK Then
                If dialog.HasClearedCache Then
                    Await RefreshCurrentViewAsync(False)
                    SetStatusText(String.Format(CultureInfo.InvariantCulture, "サムネイルキャッシュを削除しました（{0}ファイル）", dialog.LastClearedCacheFileCount))
                End If
                Return
            End If

            ' An inbox change takes precedence. The tree is rebuilt focused on the new inbox path,
            ' and a cache clear in the same session is not reported separately.
            If dialog.HasInboxChanged Then
                RebuildFolderTree(_storage.Config.InboxPath)
                Dim focusedNodeData = GetFocusedTreeNodeData()
                If focusedNodeData IsNot Nothing Then
                    Await LoadSelectedTreeNodeAsync(focusedNodeData)
                End If
                SetStatusText("詳細設定を保存しました（インボックスを変更しました）")
            ElseIf dialog.HasClearedCache Then
                Await RefreshCurrentViewAsync(False)
                SetStatusText("詳細設定を保存しました（サムネイルキャッシュを削除しました）")
            Else
                SetStatusText("詳細設定を保存しました")
            End If
        End Using
    End Sub

    Private Async Sub bbiUndoRename_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiUndoRename.ItemClick
        Await ExecuteUndoRenameAsync()
    End Sub

    Private Async Function ExecuteUndoRenameAsync() As Task
        ' Returns silently when busy or when the rename service has nothing to undo.
        If _isOperationBusy OrElse Not _renameService.CanUndo Then
            Return
        End If

        Dim undoDescription = _renameService.PeekUndoDescription()
        Dim answer = XtraMessageBox.Show(
            Me,
            String.Format(CultureInfo.InvariantCulture, "直前の一括リネーム（{0}）を元のファイル名へ戻しますか？", undoDescription),
            "一括リネームを元に戻す",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Question)
        If answer <> DialogResult.Yes Then
            Return
        End If

        ' Busy state, a fresh cancellation source and a visible progress bar are set up before the
        ' undo starts. Progress reports are routed to UpdateOperationProgress.
        SetOperationBusy(True)
        _operationCts = New CancellationTokenSource()
        SetMainProgressVisible(True, "ファイル名を元に戻しています...", 0)

        Dim progress As New Progress(Of OperationProgressInfo)(AddressOf UpdateOperationProgress)

        Try
            Dim result = Await _renameService.UndoLastAsync(_storage, _thumbnailService, progress, _operationCts.Token)
            ' The undo button state is refreshed whether or not the undo succeeded.
            UpdateUndoButtonState()

            If result.Success Then
                Dim statusText = String.Format(CultureInfo.InvariantCulture, "元に戻す完了: {0}件のファイル名を復元しました。", result.RenamedCount)
                SetStatusText(statusText)
                ' The refresh is skipped when a close is pending. The status text is reapplied
                ' after the refresh so the completion message stays visible.
                If Not _closeAfterOperation Then
                    Await RefreshCurrentViewAsync(False)
                    SetStatusText(statusText)
                End If
            Else
                XtraMessageBox.Show(Me, result.ErrorMessage, "元に戻せませんでした", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, "元に戻す処理でエラーが発生しました: " & ex.Message, "元に戻せませんでした", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            SetOperationBusy(False)
            CancelTokenSourceSafe(_operationCts)
            ' Hiding the progress bar passes the current status caption so the last message is
            ' kept.
            SetMainProgressVisible(False, bsiStatusText.Caption, 0)
            ' Runs last, so a close requested during the undo happens only after busy state and
            ' progress are cleared.
            CloseIfPendingAfterOperation()
        End Try
    End Function

    Private Async Sub bbiRefresh_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiRefresh.ItemClick
        Await RefreshCurrentViewAsync(True)
    End Sub

    Private Async Function RefreshCurrentViewAsync(rebuildTree As Boolean) As Task
        ' Only physical or unavailable folders are remembered by path; other nodes yield an empty
        ' path. Favorites, which has no path, is tracked by its own flag.
        Dim focusedPath = If(_activeTreeNode IsNot Nothing AndAlso (_activeTreeNode.IsPhysicalFolder OrElse _activeTreeNode.IsUnavailable), _activeTreeNode.FullPath, String.Empty)
        Dim favoritesSelected = _activeTreeNode IsNot Nothing AndAlso _activeTreeNode.NodeKind = FolderNodeKind.Favorites

        If rebuildTree Then
            RebuildFolderTree(focusedPath)
            If favoritesSelected Then
                ' After the rebuild, the Favorites root is focused again by scanning the root
                ' nodes for that node kind.
                For Each rootNode As TreeListNode In treFolders.Nodes
                    Dim candidate = TryCast(rootNode.Tag, FolderTreeNode)
                    If candidate IsNot Nothing AndAlso candidate.NodeKind = FolderNodeKind.Favorites Then
                        treFolders.FocusedNode = rootNode
                        Exit For
                    End If
                Next
            End If
        End If

        RefreshTagDropdowns()

        ' Falls back to the previously active node when the tree has no focused node, and nothing
        ' is loaded if both are missing.
        Dim refreshedNode = GetFocusedTreeNodeData()
        If refreshedNode Is Nothing Then
            refreshedNode = _activeTreeNode
        End If

        If refreshedNode IsNot Nothing Then
            Await LoadSelectedTreeNodeAsync(refreshedNode)
        End If
    End Function

#End Region

End Class
