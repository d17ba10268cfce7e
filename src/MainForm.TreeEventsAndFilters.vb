' Drives the folder tree on the left and the asset grid's filtering. Tree events lazily load
' subfolders, load the focused folder's assets, start subfolder moves by drag, and pick drop
' effects from modifier keys and the configured transfer modes. Context-menu commands act on the
' focused node; after each change they rebuild the tree and then reload whichever node is focused
' afterwards. The filter helpers turn combo-box indexes into model values and rebuild
' _displayedItems from _allFolderItems. Thumbnail images are disposed only when they are not one
' of the shared placeholders.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports WebAssetVault.Models
Imports WebAssetVault.Services

Partial Public Class MainForm
    Inherits XtraForm

#Region "ツリー展開"

    ''' <summary>指定した展開先パスを、ルートから順に検索して該当ノードを返します。子の列挙は目的フォルダの祖先ノードでのみ行います。</summary>
    ''' <param name="current">現在のノード</param>
    ''' <param name="normTarget">検索したいフォルダ絶対パス</param>
    Private Function FindOrExpandNodeRecursive(current As TreeListNode, normTarget As String) As TreeListNode
        ' Only nodes that are physical folders or unavailable are searched; any other kind (or a
        ' node without FolderTreeNode data) ends this branch.
        Dim fNode = TryCast(current.Tag, FolderTreeNode)
        If fNode Is Nothing OrElse (Not fNode.IsPhysicalFolder AndAlso Not fNode.IsUnavailable) Then Return Nothing

        ' Keys are normalized first so that both sides of the case-insensitive comparison below
        ' use the same form as normTarget.
        Dim nodeNorm = LibraryStorageService.NormalizePathKey(fNode.FullPath)

        ' 現在のノードが探しているフォルダであれば、子を列挙せずそのまま返す
        If String.Equals(nodeNorm, normTarget, StringComparison.OrdinalIgnoreCase) Then
            Return current
        End If

        ' An unavailable node can still be the exact match above, but it is never expanded or
        ' descended into.
        If fNode.IsUnavailable Then Return Nothing

        ' Children are loaded only along the path to the target. For example, with target
        ' C:\Lib\A\B, node C:\Lib is an ancestor and gets expanded; its child C:\Lib\X is not, so
        ' it returns Nothing without loading any of its subfolders.
        If FileTransferService.IsSameOrDescendantPath(nodeNorm, normTarget) Then
            ' 探しているフォルダの「親」である場合のみ、子を列挙しに行く
            EnsureSubFolderNodesLoaded(current)
            ' Children must be loaded before Nodes is walked, because a node that has not been
            ' loaded yet may hold only a placeholder child.
            current.Expanded = True

            For Each child As TreeListNode In current.Nodes
                Dim result = FindOrExpandNodeRecursive(child, normTarget)
                If result IsNot Nothing Then Return result
            Next
        End If

        ' ターゲットの祖先ではないため、探索を打ち切る
        Return Nothing
    End Function

#End Region

    ' ========================================================================
    ' フォルダツリーイベント群
    ' ========================================================================

    ''' <summary>ツリーノードを展開する直前にサブフォルダを遅延読み込みします。</summary>
    Private Sub treFolders_BeforeExpand(sender As Object, e As BeforeExpandEventArgs) Handles treFolders.BeforeExpand
        ' Loads subfolders on first expand, the same loader the path search uses, so both ways of
        ' opening a node produce the same children.
        EnsureSubFolderNodesLoaded(e.Node)
    End Sub

    ''' <summary>ツリーのフォーカスノードを変更し、選択フォルダの資産を遅延読み込みします。</summary>
    Private Sub treFolders_FocusedNodeChanged(sender As Object, e As FocusedNodeChangedEventArgs) Handles treFolders.FocusedNodeChanged
        ' The menu state is synced before the initialization check, so commands match the focused
        ' node even while the form is still starting up.
        SyncTreeCommandStates()
        If _isInitializing OrElse e.Node Is Nothing Then Return

        Dim fNode = TryCast(e.Node.Tag, FolderTreeNode)
        ' Placeholder nodes carry no real folder, so they never trigger an asset load.
        If fNode Is Nothing OrElse fNode.IsPlaceholder Then Return

        ' 選択フォルダの内容を読み込む
        LoadSelectedTreeNodeAsync(fNode)
    End Sub

    ''' <summary>フォルダドラッグを開始するノードを判定します。</summary>
    Private Sub treFolders_MouseDown(sender As Object, e As MouseEventArgs) Handles treFolders.MouseDown
        Dim hitInfo = treFolders.CalcHitInfo(e.Location)

        ' A right-click focuses the clicked node first, so the menu's enabled states and commands
        ' apply to it; a click on empty space shows the menu with only node-independent commands
        ' enabled.
        If e.Button = MouseButtons.Right Then
            If hitInfo.Node IsNot Nothing Then treFolders.FocusedNode = hitInfo.Node
            ShowTreeContextMenu(Control.MousePosition, hitInfo.Node IsNot Nothing)
            Return
        End If

        If e.Button = MouseButtons.Left AndAlso hitInfo.Node IsNot Nothing Then
            Dim fNode = TryCast(hitInfo.Node.Tag, FolderTreeNode)

            ' フォルダの移動ドラッグ対象はサブフォルダのみ
            If fNode IsNot Nothing AndAlso fNode.NodeKind = FolderNodeKind.SubFolder Then
                ' The start point and node are remembered so MouseMove can measure the drag
                ' distance; any other node kind clears the pending drag.
                _treeDragStartPoint = e.Location
                _treeDragNode = hitInfo.Node
            Else
                _treeDragNode = Nothing
            End If
        End If
    End Sub

    ''' <summary>ドラッグ閾値を超えたらサブフォルダの移動操作を開始します。</summary>
    Private Sub treFolders_MouseMove(sender As Object, e As MouseEventArgs) Handles treFolders.MouseMove
        If e.Button <> MouseButtons.Left OrElse _treeDragNode Is Nothing Then Return
        ' The move starts only after the pointer leaves the system drag rectangle in either
        ' direction, so a plain click never starts a drag.
        If Math.Abs(e.X - _treeDragStartPoint.X) < SystemInformation.DragSize.Width AndAlso
           Math.Abs(e.Y - _treeDragStartPoint.Y) < SystemInformation.DragSize.Height Then Return

        Dim fNode = TryCast(_treeDragNode.Tag, FolderTreeNode)
        ' The pending node is cleared before the checks, so each mouse press starts at most one
        ' drag attempt.
        _treeDragNode = Nothing
        ' The folder is checked on disk again because it may have been removed or renamed since
        ' the press.
        If fNode Is Nothing OrElse fNode.NodeKind <> FolderNodeKind.SubFolder OrElse Not IO.Directory.Exists(fNode.FullPath) Then Return

        Dim payload As New DataObject()
        ' The payload carries both the internal tree format, which DragOver checks to spot folder
        ' moves, and a standard file drop list, so targets that accept file drops can also receive
        ' the folder.
        payload.SetData(InternalTreeFolderFormat, fNode.FullPath)
        payload.SetData(DataFormats.FileDrop, New String() {fNode.FullPath})
        treFolders.DoDragDrop(payload, DragDropEffects.Move)
    End Sub

    ''' <summary>フォルダドラッグのスタート状態を初期化します。</summary>
    Private Sub treFolders_MouseUp(sender As Object, e As MouseEventArgs) Handles treFolders.MouseUp
        _treeDragNode = Nothing
    End Sub

    ''' <summary>ドラッグアウトされたアセットのドロップ先解決とフォルダの移動を処理します。</summary>
    Private Sub treFolders_DragOver(sender As Object, e As DragEventArgs) Handles treFolders.DragOver
        ' DragEventArgs coordinates are in screen space and must be converted before hit testing.
        Dim pt = treFolders.PointToClient(New Point(e.X, e.Y))
        Dim hitInfo = treFolders.CalcHitInfo(pt)
        If hitInfo.Node Is Nothing Then e.Effect = DragDropEffects.None : Return

        Dim fNode = TryCast(hitInfo.Node.Tag, FolderTreeNode)
        ' Only physical folders can be drop targets; any other node rejects every kind of drag.
        If fNode Is Nothing OrElse Not fNode.IsPhysicalFolder Then e.Effect = DragDropEffects.None : Return

        If e.Data.GetDataPresent(InternalTreeFolderFormat) Then
            ' フォルダのドラッグ移動
            Dim source = TryCast(e.Data.GetData(InternalTreeFolderFormat), String)
            ' A folder cannot be moved onto itself or into one of its own descendants, and an
            ' empty source is refused.
            If Not String.IsNullOrWhiteSpace(source) AndAlso Not FileTransferService.IsSameOrDescendantPath(source, fNode.FullPath) Then
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.None
            End If
            Return
        End If

        If e.Data.GetDataPresent(InternalAssetPathsFormat) OrElse e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' In WinForms drag KeyState, bit 8 is Ctrl and bit 4 is Shift.
            Dim isForcedCopy As Boolean = (e.KeyState And 8) = 8
            Dim isForcedMove As Boolean = (e.KeyState And 4) = 4

            ' If both keys are held, an in-app asset drag resolves to Copy while an external drag
            ' resolves to Move, because the two branches test the keys in opposite order.
            If e.Data.GetDataPresent(InternalAssetPathsFormat) Then
                ' アプリ内DnD: 修飾キーに基づき操作を強制
                If isForcedCopy Then
                    e.Effect = DragDropEffects.Copy
                ElseIf isForcedMove Then
                    e.Effect = DragDropEffects.Move
                Else
                    ' 通常のドラッグは、右ペインから出す時の挙動設定を採用
                    e.Effect = If(GetCurrentDragOutTransferMode() = DropTransferMode.Move, DragDropEffects.Move, DragDropEffects.Copy)
                End If
            Else
                ' 外部ドラッグ: Windows標準の修飾キー動作（Shift=移動, Ctrl=コピー等）
                ' を尊重しつつ、明示的な修飾キー入力があればそれを優先
                If isForcedMove Then
                    e.Effect = DragDropEffects.Move
                ElseIf isForcedCopy Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = If(GetCurrentDropTransferMode() = DropTransferMode.Move, DragDropEffects.Move, DragDropEffects.Copy)
                End If
            End If
        Else
            ' Data with none of the recognized formats is refused.
            e.Effect = DragDropEffects.None
        End If
    End Sub


#Region "フォルダツリー コンテキストメニュー"

    ''' <summary>ツリーコンテキストメニューの使用可否を選択状態へ同期します。</summary>
    Private Sub SyncTreeCommandStates(Optional hasNodeTarget As Boolean = True)
        Dim focusedNode = treFolders.FocusedNode
        ' When hasNodeTarget is False the focused node is ignored, so every target-dependent
        ' command is disabled and only Add Library stays enabled.
        Dim fNode = If(hasNodeTarget AndAlso focusedNode IsNot Nothing, TryCast(focusedNode.Tag, FolderTreeNode), Nothing)
        Dim hasTarget = fNode IsNot Nothing
        Dim isFolder = hasTarget AndAlso fNode.IsPhysicalFolder
        Dim isSubFolder = hasTarget AndAlso fNode.NodeKind = FolderNodeKind.SubFolder
        Dim isLibrary = hasTarget AndAlso fNode.NodeKind = FolderNodeKind.LibraryRoot
        Dim isInbox = hasTarget AndAlso fNode.NodeKind = FolderNodeKind.Inbox
        ' Rename and subfolder delete are also gated on the busy flag, so they cannot run during
        ' another file operation.
        Dim operationsAvailable = Not _isOperationBusy

        ' Adding a library needs no target and is always enabled.
        bbiTreeAddLibrary.Enabled = True
        bbiTreeAddSubFolder.Enabled = isFolder
        bbiTreeMiniRename.Enabled = isSubFolder AndAlso operationsAvailable
        ' サブフォルダはフォルダごみ箱、ライブラリはリスト登録解除を行うため両方可
        bbiTreeMiniDelete.Enabled = (isSubFolder AndAlso operationsAvailable) OrElse isLibrary
        ' The hint text follows the node kind because the same button performs two different
        ' actions.
        bbiTreeMiniDelete.Hint = If(isLibrary, "選択中のライブラリを一覧から登録解除します（フォルダ本体は削除されません）",
                                    "選択中のサブフォルダをごみ箱へ移動します")
        bbiTreeNewFolder.Enabled = isFolder
        bbiTreeRenameFolder.Enabled = isSubFolder AndAlso operationsAvailable
        ' ライブラリ/インボックスのルートは移動・削除できない
        bbiTreeDeleteFolder.Enabled = isSubFolder AndAlso operationsAvailable
        bbiTreeOpenExplorer.Enabled = isFolder
        bbiTreeCopyPath.Enabled = isFolder
        ' ライブラリの登録解除（フォルダ本体は不変）／インボックスの変更
        bbiTreeRemoveLibrary.Enabled = isLibrary
        bbiTreeChangeInbox.Enabled = isInbox
    End Sub

    ''' <summary>ツリーコンテキストメニューを現在選択に同期して表示します。</summary>
    Private Sub ShowTreeContextMenu(screenPoint As Point, Optional hasNodeTarget As Boolean = True)
        SyncTreeCommandStates(hasNodeTarget)
        ' State is synced right before showing, so the popup reflects the node focused by the
        ' right-click.
        pmTree.ShowPopup(screenPoint)
    End Sub

    ''' <summary>ツリーコンテキストメニューの親項目表示直前に使用可否を更新します。</summary>
    Private Sub bsiTreeAdd_Popup(sender As Object, e As EventArgs) Handles bsiTreeAdd.Popup
        ' Re-syncs when the submenu opens, because the focus may have changed since the popup was
        ' built.
        SyncTreeCommandStates()
    End Sub

    Private Sub bbiTreeAddLibrary_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeAddLibrary.ItemClick
        AddLibraryFolderFromDialog()
    End Sub

    Private Sub bbiTreeAddSubFolder_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeAddSubFolder.ItemClick
        CreateNewSubFolderUnderFocused()
    End Sub

    ''' <summary>選択中のサブフォルダーの名前を変更します。</summary>
    Private Sub bbiTreeMiniRename_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeMiniRename.ItemClick
        RenameFocusedTreeFolder()
    End Sub

    ''' <summary>選択中のサブフォルダーを削除します。</summary>
    Private Sub bbiTreeMiniDelete_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeMiniDelete.ItemClick
        ' One button routes by node kind: subfolders go to the recycle bin, library roots are
        ' unregistered, and other kinds do nothing.
        Dim fNode = GetFocusedTreeNodeData()
        If fNode Is Nothing Then Return
        If fNode.NodeKind = FolderNodeKind.SubFolder Then
            DeleteFocusedTreeFolderToRecycleBin()
        ElseIf fNode.NodeKind = FolderNodeKind.LibraryRoot Then
            RemoveFocusedLibraryFolder()
        End If
    End Sub

    Private Sub bbiTreeNewFolder_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeNewFolder.ItemClick
        CreateNewSubFolderUnderFocused()
    End Sub

    Private Sub bbiTreeRenameFolder_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeRenameFolder.ItemClick
        RenameFocusedTreeFolder()
    End Sub

    Private Sub bbiTreeDeleteFolder_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeDeleteFolder.ItemClick
        DeleteFocusedTreeFolderToRecycleBin()
    End Sub

    Private Sub bbiTreeOpenExplorer_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeOpenExplorer.ItemClick
        Dim fNode = GetFocusedTreeNodeData()
        ' Only physical folders have a real path to open.
        If fNode IsNot Nothing AndAlso fNode.IsPhysicalFolder Then WebMarkupHelper.OpenFolderInExplorer(fNode.FullPath)
    End Sub

    Private Sub bbiTreeCopyPath_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeCopyPath.ItemClick
        Dim fNode = GetFocusedTreeNodeData()
        ' The status text is shown only when the clipboard copy reports success.
        If fNode IsNot Nothing AndAlso fNode.IsPhysicalFolder AndAlso WebMarkupHelper.CopyTextToClipboard(fNode.FullPath) Then
            SetStatusText("フォルダパスをクリップボードにコピーしました")
        End If
    End Sub

    Private Sub bbiTreeRemoveLibrary_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeRemoveLibrary.ItemClick
        RemoveFocusedLibraryFolder()
    End Sub

    ''' <summary>選択中のライブラリフォルダをリストから登録解除します（フォルダ本体・画像は不変）。</summary>
    Private Sub RemoveFocusedLibraryFolder()
        Dim fNode = GetFocusedTreeNodeData()
        ' Only library roots can be unregistered; the guard is repeated here because this method
        ' is reachable from two menu items.
        If fNode Is Nothing OrElse fNode.NodeKind <> FolderNodeKind.LibraryRoot Then Return

        If XtraMessageBox.Show(Me, String.Format(CultureInfo.InvariantCulture, "ライブラリ「{0}」を一覧から登録解除しますか？" & Environment.NewLine & "（パソコン上のフォルダや画像ファイル自体は削除されません）", fNode.DisplayName),
                               "ライブラリ登録解除", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        ' Only the registration is removed; nothing on disk is touched.
        _storage.RemoveLibraryFolder(fNode.FullPath)
        ' The tree is rebuilt without a target path, so the node focused afterwards is read back
        ' rather than assumed.
        RebuildFolderTree(Nothing)

        Dim current = GetFocusedTreeNodeData()
        ' The asset pane is reloaded for whichever node ended up focused, so it does not keep
        ' showing the removed library's contents.
        If current IsNot Nothing Then LoadSelectedTreeNodeAsync(current)
    End Sub

    Private Sub bbiTreeChangeInbox_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeChangeInbox.ItemClick
        ChangeInboxFolder()
    End Sub

    Private Sub bbiTreeRefresh_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbiTreeRefresh.ItemClick
        ' The True argument is passed through to the refresh routine unchanged.
        RefreshCurrentViewAsync(True)
    End Sub

#End Region

#Region "コンテキストメニュー・フォルダ作成"

    ''' <summary>現在フォーカスされているノードの FolderTreeNode を取得します。</summary>
    Private Function GetFocusedTreeNodeData() As FolderTreeNode
        ' Returns Nothing when no node is focused or the node has no FolderTreeNode data.
        Return If(treFolders.FocusedNode Is Nothing, Nothing, TryCast(treFolders.FocusedNode.Tag, FolderTreeNode))
    End Function

    ''' <summary>選択中のフォルダーの下に新しいサブフォルダーを作成します。</summary>
    Private Sub CreateNewSubFolderUnderFocused()
        Dim parentFolder = GetFocusedTreeNodeData()
        ' If no physical folder is focused, the default inbox directory is used as the parent;
        ' that call is made only in this case.
        Dim baseFolder = If(parentFolder IsNot Nothing AndAlso parentFolder.IsPhysicalFolder,
                            parentFolder.FullPath,
                            _storage.EnsureDefaultInboxDirectory())

        Dim sourceName = XtraInputBox.Show(Me, "作成するフォルダ名を入力してください。", "新規フォルダ作成", "新しいフォルダ")
        ' A blank or whitespace name cancels without creating anything.
        If String.IsNullOrWhiteSpace(sourceName) Then Return

        Try
            ' Naming rules and failures are left to the transfer service; any exception is shown
            ' to the user as an error message.
            Dim createdPath = _transferService.CreateSubFolder(baseFolder, sourceName)
            ' The tree is rebuilt toward the new folder's path, then the focused node is read back
            ' to reload the assets.
            RebuildFolderTree(createdPath)
            SetStatusText("フォルダを作成しました: " & Path.GetFileName(createdPath))

            Dim current = GetFocusedTreeNodeData()
            If current IsNot Nothing Then LoadSelectedTreeNodeAsync(current)
        Catch ex As Exception
            XtraMessageBox.Show(Me, ex.Message, "フォルダ作成エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>選択中のフォルダーの名前を変更します。</summary>
    Private Sub RenameFocusedTreeFolder()
        Dim fNode = GetFocusedTreeNodeData()
        ' サブフォルダーの名前変更のみを許可
        If fNode Is Nothing OrElse fNode.NodeKind <> FolderNodeKind.SubFolder Then Return
        ' Checked here as well as in the menu state, because the menu state can be stale by the
        ' time the command runs.
        If _isOperationBusy Then
            ShowOperationBusyMessage()
            Return
        End If

        Dim oldName = Path.GetFileName(fNode.FullPath)
        Dim newName = XtraInputBox.Show(Me, "新しいフォルダ名を入力してください。", "フォルダ名の変更", oldName)

        ' The entered name is trimmed only for the "no change" test, using an ordinal comparison:
        ' a case-only change such as "photos" to "Photos" goes ahead, while " photos " with
        ' padding is treated as unchanged.
        If String.IsNullOrWhiteSpace(newName) OrElse String.Equals(newName.Trim(), oldName, StringComparison.Ordinal) Then
            Return
        End If

        Try
            ' The untrimmed name and the storage service are passed to the transfer service, which
            ' returns the final path used to rebuild and reselect.
            Dim finalPath = _transferService.RenameFolder(fNode.FullPath, newName, _storage)
            RebuildFolderTree(finalPath)
            SetStatusText("フォルダ名を変更しました: " & Path.GetFileName(finalPath))

            Dim current = GetFocusedTreeNodeData()
            If current IsNot Nothing Then LoadSelectedTreeNodeAsync(current)
        Catch ex As Exception
            XtraMessageBox.Show(Me, ex.Message, "フォルダ名変更エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>選択中のサブフォルダをごみ箱へ移動します（UI方針に合わせ本体を物理削除しない）。</summary>
    Private Sub DeleteFocusedTreeFolderToRecycleBin()
        Dim fNode = GetFocusedTreeNodeData()
        ' Only subfolders can be deleted, so library and inbox roots stay protected.
        If fNode Is Nothing OrElse fNode.NodeKind <> FolderNodeKind.SubFolder Then Return
        If _isOperationBusy Then
            ShowOperationBusyMessage()
            Return
        End If

        If XtraMessageBox.Show(Me, String.Format(CultureInfo.InvariantCulture, "フォルダ「{0}」をごみ箱へ移動しますか？", fNode.DisplayName),
                               "フォルダ削除の確認", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return

        Try
            ' 親パスは削除後の再選択に使うため先に確保する。
            Dim parentPath = Path.GetDirectoryName(fNode.FullPath)
            ' The folder goes to the recycle bin through the transfer service, which is also given
            ' the storage service.
            _transferService.DeleteFolderToRecycleBin(fNode.FullPath, _storage)
            RebuildFolderTree(parentPath)
            ' fNode still holds the display name in memory after the folder is gone, so it can be
            ' used for the message.
            SetStatusText("フォルダをごみ箱へ移動しました: " & fNode.DisplayName)

            Dim current = GetFocusedTreeNodeData()
            If current IsNot Nothing Then LoadSelectedTreeNodeAsync(current)
        Catch ex As Exception
            XtraMessageBox.Show(Me, "フォルダの削除に失敗しました。" & Environment.NewLine & ex.Message, "削除エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "サムネイル・フィルタ処理"

    ''' <summary>サムネイル読み込み完了・キャンセル時のUI制御</summary>
    Private Sub ShowThumbnailLoadCompleted()
        ' Skipped while another operation is busy so its progress text is not overwritten, and
        ' skipped once the form is disposed.
        If _isOperationBusy OrElse Me.IsDisposed Then Return
        ' Hides the progress bar and shows the displayed and total counts, for example "準備完了（表示
        ' 12件 / 全 40件）".
        SetMainProgressVisible(False, String.Format(CultureInfo.InvariantCulture, "準備完了（表示 {0}件 / 全 {1}件）", _displayedItems.Count, _allFolderItems.Count), 0)
    End Sub

    ''' <summary>画像を安全に差し替え</summary>
    Private Sub ReplaceAssetThumbnailSafe(item As AssetItem, newImg As Image)
        Dim oldImg As Image = item.ThumbnailImage
        ' The new image is assigned before the old one is disposed, so the item never points at a
        ' disposed image.
        item.ThumbnailImage = newImg

        ' 古いImageオブジェクトは、プレースホルダーでない場合のみ安全にDispose
        If oldImg IsNot Nothing AndAlso
           Not ReferenceEquals(oldImg, _sharedLoadingPlaceholder) AndAlso
           Not ReferenceEquals(oldImg, _sharedErrorPlaceholder) AndAlso
           Not ReferenceEquals(oldImg, newImg) Then
            Try
                oldImg.Dispose()
            Catch
            End Try
        End If
    End Sub

    ''' <summary>インメモリ変換で生成された一時的な大容量画像をメモリから解放</summary>
    Private Sub ClearAndDisposeAssetItems()
        Dim disposableImages As New List(Of Image)
        ' Disposable images are collected first and each item's reference is cleared; placeholders
        ' are left out of the list.
        For Each item As AssetItem In _allFolderItems
            If item.ThumbnailImage IsNot Nothing Then
                If Not ReferenceEquals(item.ThumbnailImage, _sharedLoadingPlaceholder) AndAlso
                   Not ReferenceEquals(item.ThumbnailImage, _sharedErrorPlaceholder) Then
                    disposableImages.Add(item.ThumbnailImage)
                End If
                item.ThumbnailImage = Nothing
            End If
        Next

        _displayedItems.Clear()
        _allFolderItems.Clear()

        ' UI上の古い参照を外し、リストをクリア
        wevAssets.RefreshData()

        ' インメモリ変換で生成されたビットマップをヒープから解放
        For Each img In disposableImages
            Try
                img.Dispose()
            Catch
            End Try
        Next
    End Sub

    ''' <summary>タイマーのティックでバッファリングされたサムネイル更新を反映します。</summary>
    Private Sub tmrThumbUiFlush_Tick(sender As Object, e As EventArgs) Handles tmrThumbUiFlush.Tick
        FlushDirtyThumbnailRows()
    End Sub

    ''' <summary>バッファリングされたサムネイル更新を一括処理</summary>
    Private Sub FlushDirtyThumbnailRows()
        Dim hasDirtyItems = False
        Dim dirtyItem As AssetItem = Nothing
        ' The queue is drained completely and its entries are only counted. For example, 30
        ' thumbnails finished since the last tick lead to one grid refresh rather than 30.
        While _dirtyThumbItems.TryDequeue(dirtyItem)
            hasDirtyItems = True
        End While

        If hasDirtyItems Then
            wevAssets.RefreshData()
        End If
    End Sub

    ''' <summary>検索、サイズフィルタ、ソート等のすべてのフィルタリング条件を適用し、グリッドを再描画します。</summary>
    Private Sub ApplyFiltersAndRefreshGrid(Optional keepSelectionPath As String = Nothing)
        ' While ResetAllFilters changes the controls, this flag turns each control's change event
        ' into a no-op.
        If _isSuppressingFilterEvents Then Return
        ' Selection target in order of priority: the explicit path, then the current asset's path,
        ' then empty. An explicit empty string is not Nothing, so it overrides the current asset
        ' and focus falls on the first row.
        Dim targetPath = If(keepSelectionPath, If(_currentSelectedAsset IsNot Nothing, _currentSelectedAsset.FilePath, String.Empty))

        Dim format = GetSelectedFormatFilter()
        Dim sizeMode = GetSelectedSizeFilter()
        Dim tag = GetSelectedTagFilter()
        Dim sortSpec = GetSelectedSortSpec()

        ' The ★ node's view is favourites-only, so an item un-favourited there leaves it at once.
        Dim favoritesOnly = chkFavoritesOnly.Checked OrElse (_activeTreeNode IsNot Nothing AndAlso _activeTreeNode.NodeKind = FolderNodeKind.Favorites)
        Dim filteredAndSortedList = _scanner.ApplyFilterAndSort(_allFolderItems, txtSearch.Text, format, sizeMode, favoritesOnly, tag, sortSpec.Item1, sortSpec.Item2)

        ' BeginUpdate and EndUpdate bracket the refill so the grid refreshes once, and the Finally
        ' block makes sure updates resume even if the copy throws.
        wevAssets.BeginUpdate()
        Try
            _displayedItems.Clear()
            For Each fItem In filteredAndSortedList
                _displayedItems.Add(fItem)
            Next
        Finally
            wevAssets.EndUpdate()
        End Try

        UpdateItemStatsLabel()
        UpdateEmptyOverlayState()

        ' If the previous item is still in the filtered list it is refocused; otherwise focus goes
        ' to the first row, index 0.
        If _displayedItems.Count > 0 Then
            Dim targetIndex = 0
            If Not String.IsNullOrEmpty(targetPath) Then
                Dim foundIndex = filteredAndSortedList.FindIndex(Function(x) x.FilePath = targetPath)
                If foundIndex >= 0 Then targetIndex = foundIndex
            End If
            ' The list index is mapped to a grid row handle; a negative handle leaves focus
            ' unchanged and skips the inspector update.
            Dim rowHandle = wevAssets.GetRowHandle(targetIndex)
            If rowHandle >= 0 Then
                wevAssets.FocusedRowHandle = rowHandle
                wevAssets.ClearSelection()
                wevAssets.SelectRow(rowHandle)
                OnFocusedAssetChanged()
            End If
        Else
            ' An empty result clears the inspector so it does not show an item that is no longer
            ' listed.
            ClearSelectedInspector()
        End If

        Dim unloadedItems = _displayedItems.Where(Function(x) Not x.IsThumbnailLoaded).ToList()
        ' Background thumbnail loading starts only while a folder-load token exists and has not
        ' been cancelled, so a filter change cannot revive a load that was already cancelled.
        If unloadedItems.Count > 0 AndAlso _folderLoadCts IsNot Nothing AndAlso Not _folderLoadCts.IsCancellationRequested Then
            LoadThumbnailsInBackgroundAsync(unloadedItems, _folderLoadCts.Token)
        End If
    End Sub

    ''' <summary>全てのフィルタおよび検索キーワードをリセットします。</summary>
    Private Sub ResetAllFilters()
        ' The flag suppresses the six control changes; filtering then runs once, after the Finally
        ' block has cleared the flag.
        _isSuppressingFilterEvents = True
        Try
            txtSearch.Text = String.Empty
            cmbFormatFilter.SelectedIndex = 0
            cmbSizeFilter.SelectedIndex = 0
            chkFavoritesOnly.Checked = False
            cmbTagFilter.SelectedIndex = 0
            cmbSortField.SelectedIndex = 0
        Finally
            _isSuppressingFilterEvents = False
        End Try
        ApplyFiltersAndRefreshGrid()
        SetStatusText("検索・フィルタ条件をリセットしました")
    End Sub

    ''' <summary>フォーマットフィルター設定値をモデルに変換します。</summary>
    Private Function GetSelectedFormatFilter() As AssetFormatFilter
        ' Index 0, and -1 when nothing is selected, both fall through to All; the other indexes
        ' must stay in step with the combo box item order.
        Select Case cmbFormatFilter.SelectedIndex
            Case 1 : Return AssetFormatFilter.WebP
            Case 2 : Return AssetFormatFilter.Avif
            Case 3 : Return AssetFormatFilter.Svg
            Case 4 : Return AssetFormatFilter.Png
            Case 5 : Return AssetFormatFilter.Jpg
            Case 6 : Return AssetFormatFilter.Gif
            Case 7 : Return AssetFormatFilter.Bmp
            Case 8 : Return AssetFormatFilter.Ico
            Case Else : Return AssetFormatFilter.All
        End Select
    End Function

    ''' <summary>サイズフィルター設定値をモデルに変換します。</summary>
    Private Function GetSelectedSizeFilter() As SizeFilterMode
        ' The same mapping scheme as the format filter: index 0 or no selection means no size
        ' filter.
        Select Case cmbSizeFilter.SelectedIndex
            Case 1 : Return SizeFilterMode.AtLeast50KB
            Case 2 : Return SizeFilterMode.AtLeast100KB
            Case 3 : Return SizeFilterMode.AtLeast200KB
            Case 4 : Return SizeFilterMode.AtLeast500KB
            Case 5 : Return SizeFilterMode.AtLeast1MB
            Case 6 : Return SizeFilterMode.Under200KB
            Case Else : Return SizeFilterMode.All
        End Select
    End Function

    ''' <summary>タグフィルター設定値を取得します。</summary>
    Private Function GetSelectedTagFilter() As String
        ' Index 0 is the "all tags" entry and -1 means no selection, so both give an empty string,
        ' which means no tag filter.
        If cmbTagFilter.SelectedIndex <= 0 Then Return String.Empty
        Return If(TryCast(cmbTagFilter.SelectedItem, String), String.Empty)
    End Function

    Private Function GetSelectedSortSpec() As Tuple(Of SortField, Boolean)
        ' Index 0 and unknown indexes give FileName with False. The pair's two items are passed to
        ' ApplyFilterAndSort as its last two arguments.
        Select Case cmbSortField.SelectedIndex
            Case 1 : Return Tuple.Create(SortField.FileName, True)
            Case 2 : Return Tuple.Create(SortField.LastWriteTime, True)
            Case 3 : Return Tuple.Create(SortField.LastWriteTime, False)
            Case 4 : Return Tuple.Create(SortField.FileSize, True)
            Case 5 : Return Tuple.Create(SortField.FileSize, False)
            Case 6 : Return Tuple.Create(SortField.Format, False)
            Case Else : Return Tuple.Create(SortField.FileName, False)
        End Select
    End Function

    Private Function GetCurrentDropTransferMode() As DropTransferMode
        ' The configured default mode used for external file drops with no modifier key held.
        Return _storage.Config.DefaultDropTransferMode
    End Function

    ''' <summary>ステータスラベルに件数を反映します。</summary>
    Private Sub UpdateItemStatsLabel()
        ' The selected-row count comes from the grid itself, so the label can be shown as, for
        ' example, "表示 12件（全 40件）｜選択 3件".
        Dim selectedCount = wevAssets.GetSelectedRows().Length
        lblItemStats.Text = String.Format(CultureInfo.InvariantCulture, "表示 {0}件（全 {1}件）｜選択 {2}件", _displayedItems.Count, _allFolderItems.Count, selectedCount)
        ' Refreshing the label also re-syncs the asset commands, because both depend on the
        ' current selection.
        SyncAssetCommandStates()
    End Sub

#End Region

End Class
