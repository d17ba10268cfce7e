Imports System.Collections.Concurrent
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports WebAssetVault.Models
Imports WebAssetVault.Services

Partial Public Class MainForm
    Inherits XtraForm

    Private Shared ReadOnly ColorMainNavy As Color = Color.FromArgb(27, 58, 92)
    Private Shared ReadOnly ColorAccentBlue As Color = Color.FromArgb(59, 110, 165)
    Private Shared ReadOnly ColorAccentTeal As Color = Color.FromArgb(45, 125, 123)
    Private Shared ReadOnly ColorBadgeSlate As Color = Color.FromArgb(71, 85, 105)
    Private Shared ReadOnly ColorBadgeIndigo As Color = Color.FromArgb(67, 86, 128)
    Private Shared ReadOnly ColorWarnText As Color = Color.FromArgb(180, 83, 9)
    Private Shared ReadOnly ColorWarnBg As Color = Color.FromArgb(255, 251, 235)
    Private Shared ReadOnly ColorBorderLight As Color = Color.FromArgb(209, 213, 219)

    ''' <summary>
    ''' Construction order matters: InitializeComponent must run first so the designer controls
    ''' exist before icons and the grid data source are assigned, and _storage must exist before the
    ''' thumbnail service because that service is given the storage's ThumbnailCacheDirectory.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        AppIconHelper.ApplyFormIcon(Me)

        _storage = New LibraryStorageService(Nothing)
        _scanner = New AssetScannerService()
        _thumbnailService = New ThumbnailService(_storage.ThumbnailCacheDirectory, Nothing)
        _transferService = New FileTransferService()
        _renameService = New BatchRenameService()

        ' The two placeholder bitmaps are created once and shared, so MainForm_FormClosing
        ' disposes them a single time rather than per asset.
        _sharedLoadingPlaceholder = ThumbnailService.CreatePlaceholderThumbnail("読込中...", False)
        _sharedErrorPlaceholder = ThumbnailService.CreatePlaceholderThumbnail("読込エラー", True)

        ApplyAllSvgIcons()

        ' Binding the grid to _displayedItems means the grid shows whatever that collection holds;
        ' other members change the collection, not the grid's rows.
        grdAssets.DataSource = _displayedItems
    End Sub

#Region "SVG Icon Population"

    ''' <summary>
    ''' Assigns an icon key to every toolbar, menu and context item; one key can serve several
    ''' items, such as "sidebar" for both library-pane toggles or "rename" for the toolbar, asset
    ''' menu and tree menu.
    ''' </summary>
    Private Sub ApplyAllSvgIcons()
        SvgIconProvider.PopulateTreeIcons(svgTreeIcons)

        SetBarItemSvg(bbiToggleLibraryPane, "sidebar")
        SetBarItemSvg(bbiMenuToggleLibraryPane, "sidebar")

        SetBarItemSvg(bbiImportFiles, "import")
        SetBarItemSvg(bbiAddLibrary, "folder_plus")
        SetBarItemSvg(bbiBatchRename, "rename")
        SetBarItemSvg(bbiUndoRename, "undo")
        SetBarItemSvg(bbiExportWebp, "export_webp")
        SetBarItemSvg(bbiRefresh, "refresh")
        SetBarItemSvg(bbiSettings, "settings")
        SetBarItemSvg(bbiToolbarManual, "manual")

        SetBarItemSvg(bbiOpenActiveFolder, "folder_open")
        SetBarItemSvg(bbiExit, "exit")

        SetBarItemSvg(bbiViewBgChecker, "bg_checker")
        SetBarItemSvg(bbiViewBgWhite, "bg_white")
        SetBarItemSvg(bbiViewBgDark, "bg_dark")
        SetBarItemSvg(bbiViewZoomFit, "zoom_fit")
        SetBarItemSvg(bbiViewZoomActual, "zoom_actual")
        SetBarItemSvg(bbiResetFilters, "filter_clear")

        SetBarItemSvg(bbiOpenOnlineManual, "manual")
        SetBarItemSvg(bbiCheckLatestVersion, "update_check")
        SetBarItemSvg(bbiOpenDalrilinSite, "external_link")
        SetBarItemSvg(bbiAbout, "info")
        SetBarItemSvg(bbiToolbarCheckLatest, "update_check")

        SetBarItemSvg(bbiCancelMain, "cancel")

        ' The tree mini buttons use 14 px icons instead of the default 16 px, to fit the smaller
        ' strip above the folder tree.
        SetBarItemSvg(bsiTreeAdd, "folder_plus", 14)
        SetBarItemSvg(bbiTreeAddLibrary, "tree_library")
        SetBarItemSvg(bbiTreeAddSubFolder, "folder_plus")
        SetBarItemSvg(bbiTreeMiniRename, "rename", 14)
        SetBarItemSvg(bbiTreeMiniDelete, "trash", 14)

        SetBarItemSvg(bbiInspectorFavorite, "star")
        SetBarItemSvg(bbiInspectorCopyPath, "copy_path")
        SetBarItemSvg(bbiInspectorCopyImgTag, "copy_tag")

        SetBarItemSvg(bbiAssetOpenDefault, "open_default")
        SetBarItemSvg(bbiAssetOpenExplorer, "folder_open")
        SetBarItemSvg(bbiAssetCopyPath, "copy_path")
        SetBarItemSvg(bbiAssetCopyImgTag, "copy_tag")
        SetBarItemSvg(bbiAssetCopyImage, "copy_image")
        SetBarItemSvg(bbiAssetExportWebp, "export_webp")
        SetBarItemSvg(bbiAssetBatchRename, "rename")
        SetBarItemSvg(bbiAssetEditTags, "edit_tags")
        SetBarItemSvg(bbiAssetToggleFavorite, "star")
        SetBarItemSvg(bbiAssetDelete, "trash")

        SetBarItemSvg(bbiTreeNewFolder, "folder_plus")
        SetBarItemSvg(bbiTreeRenameFolder, "rename")
        SetBarItemSvg(bbiTreeDeleteFolder, "trash")
        SetBarItemSvg(bbiTreeOpenExplorer, "folder_open")
        SetBarItemSvg(bbiTreeCopyPath, "copy_path")
        SetBarItemSvg(bbiTreeChangeInbox, "inbox")
        SetBarItemSvg(bbiTreeRemoveLibrary, "unlink")
        SetBarItemSvg(bbiTreeRefresh, "refresh")

        ' The empty-state overlay icon is set directly on the label, not through SetBarItemSvg,
        ' because it is not a BarItem and is drawn larger at 32 px.
        lblEmptyIcon.ImageOptions.SvgImage = SvgIconProvider.GetIcon("import")
        lblEmptyIcon.ImageOptions.SvgImageSize = New Size(32, 32)
        lblEmptyIcon.ImageOptions.SvgImageColorizationMode = SvgImageColorizationMode.Default
        lblEmptyIcon.ImageOptions.Alignment = ContentAlignment.MiddleCenter

        ' AllowDrop is enabled on each overlay label so that drag-and-drop events also reach those
        ' labels while they cover the empty grid.
        lblEmptyIcon.AllowDrop = True
        lblEmptyTitle.AllowDrop = True
        lblEmptyActionHint.AllowDrop = True
        lblEmptySubtitle.AllowDrop = True
    End Sub

    ''' <summary>
    ''' Applies one icon from SvgIconProvider to a bar item as a square of sizePx by sizePx, with
    ''' default colorization so it follows the skin.
    ''' </summary>
    Private Shared Sub SetBarItemSvg(ByVal item As BarItem, ByVal iconKey As String, Optional ByVal sizePx As Integer = 16)
        item.ImageOptions.SvgImage = SvgIconProvider.GetIcon(iconKey)
        item.ImageOptions.SvgImageSize = New Size(sizePx, sizePx)
        item.ImageOptions.SvgImageColorizationMode = SvgImageColorizationMode.Default
    End Sub

#End Region

    ''' <summary>
    ''' While _isInitializing is True, the splitter, collapse-toggle and status-text handlers skip
    ''' their side effects; the Finally clears the flag even if a step throws, so the form is not
    ''' left stuck in initializing mode.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _isInitializing = True
        Try
            VerifyImageEngineOnStartup()

            _storage.EnsureDefaultInboxDirectory()

            ApplySavedConfigToUi()

            RefreshTagDropdowns()

            ' Reopens the folder that was last saved; RebuildFolderTree focuses the inbox when
            ' that path is empty or can no longer be found.
            RebuildFolderTree(_storage.Config.LastSelectedPath)

            UpdatePreviewBgButtons()
            UpdateZoomButtons()
            UpdateUndoButtonState()
            EnforceLeftPaneMaxWidth()
            SyncLibraryCollapseButtons()
            SyncTreeCommandStates(True)
            SyncAssetCommandStates()
            LayoutCenterTopControls()
            CenterEmptyOverlay()
        Finally
            _isInitializing = False
        End Try

        ' The focused folder is loaded only after _isInitializing is cleared, so the load runs
        ' with normal UI handling; Load does not wait for the asynchronous call to finish.
        If treFolders.FocusedNode IsNot Nothing Then
            Dim selectedNodeData = TryCast(treFolders.FocusedNode.Tag, FolderTreeNode)
            If selectedNodeData IsNot Nothing Then
                LoadSelectedTreeNodeAsync(selectedNodeData)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A close attempt goes one of three ways. If an operation is running and a close is already
    ''' pending, further attempts are cancelled. If the user declines, the close is cancelled. If
    ''' the user accepts, the work is cancelled and _closeAfterOperation records the pending close.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If _isOperationBusy Then
            If _closeAfterOperation Then
                e.Cancel = True
                Return
            ElseIf XtraMessageBox.Show(
                    Me,
                    "現在ファイル操作を実行中です。中断して終了しますか？" & Environment.NewLine &
                    "（処理中のファイルを安全な状態に戻してから終了します）",
                    "終了確認",
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question) <> DialogResult.Yes Then
                e.Cancel = True
                Return
            Else
                ' Busy is checked again because the modal dialog keeps processing messages, so the
                ' operation may have finished meanwhile; in that case shutdown simply continues
                ' below.
                If _isOperationBusy Then
                    _closeAfterOperation = True
                    e.Cancel = True
                    CancelActiveWork()
                    SetStatusText("処理を中断しています。安全な状態に戻した後で終了します...")
                    Return
                End If
            End If
        End If

        ' Pending inspector edits and UI state are saved before anything is cancelled or disposed,
        ' so the values written still reflect the live controls.
        SavePendingInspectorChangesImmediate()
        SaveUiStateToConfig()

        ' Background loads and operations are cancelled before the timers stop and the bitmaps are
        ' disposed, so running work is told to stop before the resources it uses go away.
        CancelTokenSourceSafe(_folderLoadCts)
        CancelTokenSourceSafe(_previewLoadCts)
        CancelTokenSourceSafe(_operationCts)

        ' The timers are stopped so that no tick fires into a form whose bitmaps and items are
        ' being disposed.
        tmrSearchDebounce.Stop()
        tmrTagSave.Stop()
        tmrMemoSave.Stop()
        tmrThumbUiFlush.Stop()

        DisposeCurrentPreviewBitmaps()
        ClearAndDisposeAssetItems()

        ' The fields are set to Nothing after disposal so that any later check sees no bitmap
        ' instead of a disposed one.
        If _sharedLoadingPlaceholder IsNot Nothing Then
            _sharedLoadingPlaceholder.Dispose()
            _sharedLoadingPlaceholder = Nothing
        End If
        If _sharedErrorPlaceholder IsNot Nothing Then
            _sharedErrorPlaceholder.Dispose()
            _sharedErrorPlaceholder = Nothing
        End If

        _thumbnailService.Dispose()
    End Sub

    ''' <summary>
    ''' The first four shortcuts (Ctrl+F, Ctrl+O, Ctrl+B, F5) work even while typing; each handled
    ''' key sets e.Handled and returns, so only one action runs per key press.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.Control AndAlso e.KeyCode = Keys.F Then
            txtSearch.Focus()
            txtSearch.SelectAll()
            e.Handled = True
            Return
        End If

        If e.Control AndAlso e.KeyCode = Keys.O Then
            ImportFilesFromDialogAsync()
            e.Handled = True
            Return
        End If

        If e.Control AndAlso e.KeyCode = Keys.B Then
            SetLibraryPaneCollapsed(Not splOuter.Collapsed)
            e.Handled = True
            Return
        End If

        If e.KeyCode = Keys.F5 Then
            RefreshCurrentViewAsync(True)
            e.Handled = True
            Return
        End If

        ' Ctrl+Z, F2 and Delete are ignored while a text editor is active, so they keep their
        ' normal meaning inside text boxes instead of undoing a rename or deleting files.
        Dim activeControl = Me.ActiveControl
        Dim isEditingText As Boolean =
            TypeOf activeControl Is TextBoxBase OrElse
            TypeOf activeControl Is TextEdit OrElse
            TypeOf activeControl Is MemoEdit

        If e.Control AndAlso e.KeyCode = Keys.Z AndAlso Not isEditingText AndAlso _renameService.CanUndo Then
            ExecuteUndoRenameAsync()
            e.Handled = True
            Return
        End If

        If e.KeyCode = Keys.F2 AndAlso Not isEditingText Then
            If treFolders.ContainsFocus Then
                RenameFocusedTreeFolder()
                e.Handled = True
                Return
            End If

            ' F2 in the grid opens the batch rename dialog only when there are items shown and at
            ' least one is selected; otherwise the key falls through unhandled.
            If grdAssets.ContainsFocus AndAlso _displayedItems.Count > 0 AndAlso GetSelectedAssets().Count > 0 Then
                OpenBatchRenameDialog()
                e.Handled = True
                Return
            End If
        End If

        ' Delete gives the grid priority: the selected assets are recycled if the grid has focus,
        ' and the focused tree folder is recycled only when the tree has focus.
        If e.KeyCode = Keys.Delete AndAlso Not isEditingText Then
            If grdAssets.ContainsFocus AndAlso GetSelectedAssets().Count > 0 Then
                DeleteSelectedAssetsToRecycleBin()
                e.Handled = True
                Return
            End If

            If treFolders.ContainsFocus Then
                DeleteFocusedTreeFolderToRecycleBin()
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' VerifyRuntimeAvailable fills runtimeInfo through its ByRef argument; that text is shown to
    ''' the user only on failure, and on success the status bar reads ready instead.
    ''' </summary>
    Private Sub VerifyImageEngineOnStartup()
        Dim runtimeInfo As String = String.Empty
        If Not MagickNativeLoader.VerifyRuntimeAvailable(runtimeInfo) Then
            SetStatusText("警告: 一部の画像形式（WebP / AVIF）を読み込む準備が完了していません")
            XtraMessageBox.Show(Me, runtimeInfo, "画像読み込みの初期化警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        SetStatusText("準備完了")
    End Sub

    ''' <summary>
    ''' Converts a size designed at 96 DPI to device pixels, using 96 if DeviceDpi reports 0; at 120
    ''' DPI, 4 becomes 5, and 10 becomes 12 because CInt rounds 12.5 to the even number.
    ''' </summary>
    Private Function ScaleLogicalPixels(ByVal logicalPx As Integer) As Integer
        Dim dpi As Integer = If(DeviceDpi > 0, DeviceDpi, 96)
        Return CInt(logicalPx * (dpi / 96.0R))
    End Function

    ''' <summary>
    ''' Caps the library pane at the DPI-scaled maximum; a height of 0 in MaximumSize leaves the
    ''' height unlimited. The size is reassigned only when it differs, to avoid needless relayout,
    ''' and a collapsed pane's splitter position is left alone.
    ''' </summary>
    Private Sub EnforceLeftPaneMaxWidth()
        If splOuter Is Nothing Then Return

        Dim scaledMax As Integer = ScaleLogicalPixels(MaxLeftPaneLogicalWidth)
        If splOuter.Panel1.MaximumSize.Width <> scaledMax Then
            splOuter.Panel1.MaximumSize = New Size(scaledMax, 0)
        End If

        If Not splOuter.Collapsed AndAlso splOuter.SplitterPosition > scaledMax Then
            splOuter.SplitterPosition = scaledMax
        End If
    End Sub

    ''' <summary>
    ''' During initialization ApplySavedConfigToUi calls EnforceLeftPaneMaxWidth itself, so the
    ''' handler skips it until loading is done.
    ''' </summary>
    Private Sub splOuter_SplitterPositionChanged(sender As Object, e As EventArgs) Handles splOuter.SplitterPositionChanged
        If Not _isInitializing Then
            EnforceLeftPaneMaxWidth()
        End If
    End Sub

    Private Sub splOuter_SplitGroupPanelCollapsed(sender As Object, e As SplitGroupPanelCollapsedEventArgs) Handles splOuter.SplitGroupPanelCollapsed
        SyncLibraryCollapseButtons()
        LayoutCenterTopControls()
        CenterEmptyOverlay()
    End Sub

    ''' <summary>
    ''' Every collapse change goes through here so that the two toggle buttons, the top-bar layout
    ''' and the empty overlay position stay in step with the splitter; the status message is
    ''' suppressed during startup.
    ''' </summary>
    Private Sub SetLibraryPaneCollapsed(ByVal collapsed As Boolean)
        If splOuter.Collapsed <> collapsed Then
            splOuter.Collapsed = collapsed
        End If

        SyncLibraryCollapseButtons()
        LayoutCenterTopControls()
        CenterEmptyOverlay()

        If Not _isInitializing Then
            SetStatusText(If(collapsed, "ライブラリパネルを折りたたみました", "ライブラリパネルを表示しました"))
        End If
    End Sub

    Private Sub pnlCenterTop_Resize(sender As Object, e As EventArgs) Handles pnlCenterTop.Resize
        LayoutCenterTopControls()
    End Sub

    ''' <summary>
    ''' Lays the controls out from right to left; at 96 DPI in an 800 px panel, a 40 px value label
    ''' sits at 750, and a 150 px track bar at 750-4-150 = 596, with the caption to its left.
    ''' </summary>
    Private Sub LayoutCenterTopControls()
        If pnlCenterTop Is Nothing OrElse lblThumbSizeValue Is Nothing OrElse trkThumbSize Is Nothing OrElse lblThumbSizeCaption Is Nothing Then
            Return
        End If

        Dim rightMargin As Integer = ScaleLogicalPixels(10)
        Dim gap As Integer = ScaleLogicalPixels(4)

        lblThumbSizeValue.Left = pnlCenterTop.ClientSize.Width - rightMargin - lblThumbSizeValue.Width
        trkThumbSize.Left = lblThumbSizeValue.Left - gap - trkThumbSize.Width
        lblThumbSizeCaption.Left = trkThumbSize.Left - gap - lblThumbSizeCaption.Width
    End Sub

    ''' <summary>
    ''' _isSyncingLibraryCollapse stops the Checked assignments below from re-entering
    ''' bbiToggleLibraryPane_CheckedChanged and collapsing the pane a second time.
    ''' </summary>
    Private Sub SyncLibraryCollapseButtons()
        _isSyncingLibraryCollapse = True
        Try
            Dim isLibraryVisible As Boolean = Not splOuter.Collapsed
            bbiToggleLibraryPane.Checked = isLibraryVisible
            bbiMenuToggleLibraryPane.Checked = isLibraryVisible
        Finally
            _isSyncingLibraryCollapse = False
        End Try
    End Sub

    ''' <summary>
    ''' This handler serves both the toolbar and the menu toggle; a checked item means the pane is
    ''' visible, so it is collapsed when the item is unchecked.
    ''' </summary>
    Private Sub bbiToggleLibraryPane_CheckedChanged(sender As Object, e As ItemClickEventArgs) Handles bbiToggleLibraryPane.CheckedChanged, bbiMenuToggleLibraryPane.CheckedChanged
        If _isInitializing OrElse _isSyncingLibraryCollapse Then
            Return
        End If

        Dim checkItem = TryCast(e.Item, BarCheckItem)
        If checkItem Is Nothing Then
            Return
        End If

        SetLibraryPaneCollapsed(Not checkItem.Checked)
    End Sub

    Private Sub MainForm_DpiChanged(sender As Object, e As DpiChangedEventArgs) Handles MyBase.DpiChanged
        EnforceLeftPaneMaxWidth()
        CenterEmptyOverlay()
    End Sub

    ''' <summary>
    ''' Restores window geometry and pane sizes from the saved config. A saved thumbnail size is
    ''' clamped to 64–256, so 300 becomes 256 and 10 becomes 64. A pane width is applied only when
    ''' it fits the current splitter limits, which skips values from a larger window.
    ''' </summary>
    Private Sub ApplySavedConfigToUi()
        Dim config = _storage.Config
        FormLocationHelper.ApplyMainFormLocation(Me, config, 1020, 760)

        If config.IsMaximized Then
            Me.WindowState = FormWindowState.Maximized
        End If

        Dim savedThumbSize = Math.Max(64, Math.Min(256, config.ThumbnailSize))
        trkThumbSize.Value = savedThumbSize
        ApplyThumbnailSize(savedThumbSize)

        _previewBgMode = config.PreviewBackground

        Dim maxLeftPaneWidthPx As Integer = ScaleLogicalPixels(MaxLeftPaneLogicalWidth)
        ' A saved left width that passes the bounds check is still capped at the DPI-scaled
        ' maximum, so at 96 DPI a saved width above the cap becomes the cap.
        If config.LeftPaneWidth >= splOuter.Panel1.MinSize AndAlso
           config.LeftPaneWidth <= splOuter.Width - splOuter.Panel2.MinSize Then
            splOuter.SplitterPosition = Math.Min(config.LeftPaneWidth, maxLeftPaneWidthPx)
        End If
        If config.RightPaneWidth >= splInner.Panel2.MinSize AndAlso
           config.RightPaneWidth <= splInner.Width - splInner.Panel1.MinSize Then
            splInner.SplitterPosition = config.RightPaneWidth
        End If
        EnforceLeftPaneMaxWidth()
    End Sub

    ''' <summary>
    ''' Errors are swallowed so that a failure to write the config never blocks the form from
    ''' closing.
    ''' </summary>
    Private Sub SaveUiStateToConfig()
        Try
            Dim config = _storage.Config
            FormLocationHelper.SaveMainFormLocation(Me, config)
            config.ThumbnailSize = trkThumbSize.Value
            config.PreviewBackground = _previewBgMode
            ' The left width is not stored while collapsed, so the last expanded width is kept for
            ' the next start.
            If Not splOuter.Collapsed Then
                config.LeftPaneWidth = splOuter.SplitterPosition
            End If
            config.RightPaneWidth = splInner.SplitterPosition
            ' Only physical folders are remembered; virtual nodes such as favorites have no real
            ' path to restore.
            If _activeTreeNode IsNot Nothing AndAlso _activeTreeNode.IsPhysicalFolder Then
                config.LastSelectedPath = _activeTreeNode.FullPath
            End If
            _storage.SaveConfig()
        Catch
        End Try
    End Sub

    Private Sub SetStatusText(ByVal text As String)
        bsiStatusText.Caption = If(text, String.Empty)
    End Sub

    Private Sub SetActiveFolderStatusText(ByVal displayText As String, ByVal fullPathHint As String)
        bsiActiveFolderPath.Caption = If(displayText, String.Empty)
        bsiActiveFolderPath.Hint = If(
            String.IsNullOrWhiteSpace(fullPathHint),
            "表示中の対象",
            fullPathHint & Environment.NewLine & "（クリックするとエクスプローラーで開きます）")
    End Sub

    ''' <summary>
    ''' Out-of-range values are clamped, so -5 shows as 0 and 140 as 100.
    ''' </summary>
    Private Sub SetMainProgressPercent(ByVal percent As Integer)
        beiMainProgress.EditValue = Math.Max(0, Math.Min(100, percent))
    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree in a fixed order (inbox, favorites, then each configured library
    ''' root) inside BeginUpdate/EndUpdate. The Finally ensures drawing resumes even if building
    ''' fails.
    ''' </summary>
    Private Sub RebuildFolderTree(Optional ByVal selectPath As String = Nothing)
        treFolders.BeginUpdate()
        Try
            treFolders.Nodes.Clear()

            Dim inboxPath As String = _storage.EnsureDefaultInboxDirectory()
            Dim inboxNodeData As New FolderTreeNode() With {
                .NodeId = "INBOX",
                .DisplayName = "インボックス（未整理）",
                .FullPath = inboxPath,
                .NodeKind = FolderNodeKind.Inbox,
                .IconIndex = 0
            }
            Dim inboxTreeNode = AddTreeNode(Nothing, inboxNodeData)
            AddDummyChildIfNeeded(inboxTreeNode, inboxPath)

            Dim favoritesNodeData As New FolderTreeNode() With {
                .NodeId = "FAVORITES",
                .DisplayName = "お気に入り一覧（★）",
                .FullPath = String.Empty,
                .NodeKind = FolderNodeKind.Favorites,
                .IconIndex = 1
            }
            AddTreeNode(Nothing, favoritesNodeData)

            Dim libraryEntries = _storage.Config.Libraries _
            .Where(Function(x) x IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(x.Path)) _
            .ToList()

            ' All root probes are started before any is waited on, so the existence checks run in
            ' parallel and a slow library does not delay the checks of the others.
            Dim probes = libraryEntries.Select(Function(x) StartLibraryRootProbe(x.Path)).ToList()

            For i As Integer = 0 To libraryEntries.Count - 1
                Dim entry = libraryEntries(i)
                Dim probe = probes(i)
                ' Each wait is the time left from that probe's own start: with a timeout T and a
                ' probe already running for 400 ms, it waits T-400 ms, and once the time has run
                ' out it waits 0 and only samples the current state.
                Dim timeoutMs As Integer = CInt(Math.Max(0&, LibraryRootProbeTimeoutMs - probe.Elapsed.ElapsedMilliseconds))
                Dim completed As Boolean
                Dim isAccessible As Boolean
                Try
                    completed = probe.Check.Wait(timeoutMs)
                    isAccessible = completed AndAlso probe.Check.Result
                Catch
                    completed = True
                    isAccessible = False
                End Try

                Dim displayName As String =
                    If(String.IsNullOrWhiteSpace(entry.Name), Path.GetFileName(entry.Path), entry.Name)
                ' A probe that did not finish in time adds the no-response suffix and marks the
                ' node unavailable; a finished probe that found no folder only adds the not-found
                ' suffix.
                If Not completed Then
                    displayName &= "（応答なし）"
                ElseIf Not isAccessible Then
                    displayName &= "（未検出）"
                End If

                Dim rootNodeData As New FolderTreeNode() With {
                    .NodeId = "LIB:" & entry.Path,
                    .DisplayName = displayName,
                    .FullPath = entry.Path,
                    .NodeKind = FolderNodeKind.LibraryRoot,
                    .IconIndex = 2,
                    .IsUnavailable = Not completed
                }
                Dim rootTreeNode = AddTreeNode(Nothing, rootNodeData)
                ' Only reachable roots get a placeholder child, so an unreachable library shows no
                ' expand arrow and is never scanned.
                If isAccessible Then
                    AddDummyChildIfNeeded(rootTreeNode, entry.Path)
                End If
            Next

            Dim nodeToFocus As TreeListNode = Nothing
            If Not String.IsNullOrWhiteSpace(selectPath) Then
                nodeToFocus = FindOrExpandNodeByPath(selectPath)
            End If

            ' Falls back to the inbox when there is no saved path or it was not found under any
            ' root.
            If nodeToFocus Is Nothing Then
                nodeToFocus = inboxTreeNode
            End If
            If nodeToFocus IsNot Nothing Then
                treFolders.FocusedNode = nodeToFocus
            End If
        Finally
            treFolders.EndUpdate()
        End Try

        SyncTreeCommandStates(True)
    End Sub

    ''' <summary>
    ''' Reuses an unfinished probe for the same path string, so a blocked Directory.Exists call is
    ''' not joined by another thread on every rebuild; a reused probe keeps its original stopwatch,
    ''' so its remaining wait is shorter. A completed probe is replaced with a fresh check.
    ''' </summary>
    Private Function StartLibraryRootProbe(ByVal folderPath As String) As LibraryRootProbe
        Dim existing As LibraryRootProbe = Nothing
        If _libraryRootProbes.TryGetValue(folderPath, existing) AndAlso Not existing.Check.IsCompleted Then
            Return existing
        End If

        ' LongRunning asks the scheduler for a dedicated thread, so an existence check that blocks
        ' does not hold a thread-pool worker.
        Dim probe As New LibraryRootProbe(
            Task.Factory.StartNew(
                Function() Directory.Exists(folderPath),
                CancellationToken.None,
                TaskCreationOptions.LongRunning,
                TaskScheduler.Default))
        _libraryRootProbes(folderPath) = probe
        Return probe
    End Function

    ''' <summary>
    ''' The FolderTreeNode is stored as the node's Tag, which is how the other methods read node
    ''' data back; it also uses the same icon whether selected or not.
    ''' </summary>
    Private Function AddTreeNode(ByVal parentNode As TreeListNode, ByVal data As FolderTreeNode) As TreeListNode
        Dim newNode = treFolders.AppendNode(New Object() {data.DisplayName}, parentNode, data)
        newNode.ImageIndex = data.IconIndex
        newNode.SelectImageIndex = data.IconIndex
        Return newNode
    End Function

    ''' <summary>
    ''' Adds a placeholder child so the tree shows an expand arrow without listing the folder's
    ''' contents; EnsureSubFolderNodesLoaded replaces it on first load. The placeholder has no
    ''' NodeId or FullPath.
    ''' </summary>
    Private Sub AddDummyChildIfNeeded(ByVal parentNode As TreeListNode, ByVal folderPath As String)
        If _scanner.HasSubDirectories(folderPath) Then
            Dim dummyData As New FolderTreeNode() With {
                .DisplayName = "読込中...",
                .IsPlaceholder = True,
                .IconIndex = 3
            }
            AddTreeNode(parentNode, dummyData)
        End If
    End Sub

    ''' <summary>
    ''' Loads a folder's real children on demand, only once per node. Virtual nodes, placeholders
    ''' and already loaded nodes return at once.
    ''' </summary>
    Private Sub EnsureSubFolderNodesLoaded(ByVal parentNode As TreeListNode)
        If parentNode Is Nothing Then Return

        Dim parentData = TryCast(parentNode.Tag, FolderTreeNode)
        If parentData Is Nothing OrElse Not parentData.IsPhysicalFolder OrElse parentData.IsChildrenLoaded Then
            Return
        End If

        treFolders.BeginUpdate()
        Try
            ' Clearing first removes the placeholder child added by AddDummyChildIfNeeded, so it
            ' is never shown beside the real folders.
            parentNode.Nodes.Clear()
            Dim dirs = _scanner.EnumerateSubDirectories(parentData.FullPath)
            For Each dirInfo As DirectoryInfo In dirs
                Dim childData As New FolderTreeNode() With {
                    .NodeId = "DIR:" & dirInfo.FullName,
                    .ParentId = parentData.NodeId,
                    .DisplayName = dirInfo.Name,
                    .FullPath = dirInfo.FullName,
                    .NodeKind = FolderNodeKind.SubFolder,
                    .IconIndex = 3
                }
                Dim childTreeNode = AddTreeNode(parentNode, childData)
                AddDummyChildIfNeeded(childTreeNode, dirInfo.FullName)
            Next
            ' The flag is set only after enumeration succeeds; if scanning throws, the node stays
            ' unloaded so a later expand tries again, while the Finally still ends the update.
            parentData.IsChildrenLoaded = True
        Finally
            treFolders.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes the target with the same key function as storage and searches the roots in tree
    ''' order, returning the first match, so the inbox is checked before any library root; an empty
    ''' key returns Nothing without searching.
    ''' </summary>
    Private Function FindOrExpandNodeByPath(ByVal targetPath As String) As TreeListNode
        Dim normTarget = LibraryStorageService.NormalizePathKey(targetPath)
        If String.IsNullOrEmpty(normTarget) Then Return Nothing

        For Each rootNode As TreeListNode In treFolders.Nodes
            Dim foundNode = FindOrExpandNodeRecursive(rootNode, normTarget)
            If foundNode IsNot Nothing Then
                Return foundNode
            End If
        Next

        Return Nothing
    End Function

End Class
