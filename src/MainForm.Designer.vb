Partial Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.barManagerMain = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barMainMenu = New DevExpress.XtraBars.Bar
        Me.barMainToolbar = New DevExpress.XtraBars.Bar
        Me.barStatus = New DevExpress.XtraBars.Bar
        Me.barTreeHeader = New DevExpress.XtraBars.Bar
        Me.barPreviewHeader = New DevExpress.XtraBars.Bar
        Me.barInspectorActions = New DevExpress.XtraBars.Bar
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.sbdcTreeHeader = New DevExpress.XtraBars.StandaloneBarDockControl
        Me.sbdcPreviewHeader = New DevExpress.XtraBars.StandaloneBarDockControl
        Me.sbdcInspectorActions = New DevExpress.XtraBars.StandaloneBarDockControl
        Me.bsiMenuFile = New DevExpress.XtraBars.BarSubItem
        Me.bsiMenuEdit = New DevExpress.XtraBars.BarSubItem
        Me.bsiMenuView = New DevExpress.XtraBars.BarSubItem
        Me.bsiMenuTools = New DevExpress.XtraBars.BarSubItem
        Me.bsiMenuHelp = New DevExpress.XtraBars.BarSubItem
        Me.bbiToggleLibraryPane = New DevExpress.XtraBars.BarCheckItem
        Me.bbiMenuToggleLibraryPane = New DevExpress.XtraBars.BarCheckItem
        Me.bbiImportFiles = New DevExpress.XtraBars.BarButtonItem
        Me.bbiAddLibrary = New DevExpress.XtraBars.BarButtonItem
        Me.bbiBatchRename = New DevExpress.XtraBars.BarButtonItem
        Me.bbiUndoRename = New DevExpress.XtraBars.BarButtonItem
        Me.bbiExportWebp = New DevExpress.XtraBars.BarButtonItem
        Me.bbiRefresh = New DevExpress.XtraBars.BarButtonItem
        Me.bbiSettings = New DevExpress.XtraBars.BarButtonItem
        Me.bbiToolbarManual = New DevExpress.XtraBars.BarButtonItem
        Me.bbiOpenActiveFolder = New DevExpress.XtraBars.BarButtonItem
        Me.bbiExit = New DevExpress.XtraBars.BarButtonItem
        Me.bbiViewBgChecker = New DevExpress.XtraBars.BarCheckItem
        Me.bbiViewBgWhite = New DevExpress.XtraBars.BarCheckItem
        Me.bbiViewBgDark = New DevExpress.XtraBars.BarCheckItem
        Me.bbiViewZoomFit = New DevExpress.XtraBars.BarCheckItem
        Me.bbiViewZoomActual = New DevExpress.XtraBars.BarCheckItem
        Me.bbiResetFilters = New DevExpress.XtraBars.BarButtonItem
        Me.bbiOpenOnlineManual = New DevExpress.XtraBars.BarButtonItem
        Me.bbiCheckLatestVersion = New DevExpress.XtraBars.BarButtonItem
        Me.bbiOpenDalrilinSite = New DevExpress.XtraBars.BarButtonItem
        Me.bbiAbout = New DevExpress.XtraBars.BarButtonItem
        Me.bbiToolbarCheckLatest = New DevExpress.XtraBars.BarButtonItem
        Me.bsiStatusText = New DevExpress.XtraBars.BarStaticItem
        Me.beiMainProgress = New DevExpress.XtraBars.BarEditItem
        Me.riMainProgress = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
        Me.bbiCancelMain = New DevExpress.XtraBars.BarButtonItem
        Me.bsiActiveFolderPath = New DevExpress.XtraBars.BarStaticItem
        Me.bbiDalrilinCredit = New DevExpress.XtraBars.BarButtonItem
        Me.bsiTreeAdd = New DevExpress.XtraBars.BarSubItem
        Me.bbiTreeAddLibrary = New DevExpress.XtraBars.BarButtonItem
        Me.bbiTreeAddSubFolder = New DevExpress.XtraBars.BarButtonItem
        Me.bbiTreeMiniRename = New DevExpress.XtraBars.BarButtonItem
        Me.bbiTreeMiniDelete = New DevExpress.XtraBars.BarButtonItem
        Me.bsiPreviewTitle = New DevExpress.XtraBars.BarStaticItem
        Me.bbiPrevBgChecker = New DevExpress.XtraBars.BarCheckItem
        Me.bbiPrevBgWhite = New DevExpress.XtraBars.BarCheckItem
        Me.bbiPrevBgDark = New DevExpress.XtraBars.BarCheckItem
        Me.bbiPrevZoomFit = New DevExpress.XtraBars.BarCheckItem
        Me.bbiPrevZoomActual = New DevExpress.XtraBars.BarCheckItem
        Me.bbiInspectorFavorite = New DevExpress.XtraBars.BarCheckItem
        Me.bbiInspectorCopyPath = New DevExpress.XtraBars.BarButtonItem
        Me.bbiInspectorCopyImgTag = New DevExpress.XtraBars.BarButtonItem
        Me.pmAsset = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.bbiAssetOpenDefault = New DevExpress.XtraBars.BarButtonItem
        Me.bbiAssetOpenExplorer = New DevExpress.XtraBars.BarButtonItem
        Me.bbiAssetCopyPath = New DevExpress.XtraBars.BarButtonItem
        Me.bbiAssetCopyImgTag = New DevExpress.XtraBars.BarButtonItem
        Me.bbiAssetCopyImage = New DevExpress.XtraBars.BarButtonItem
        Me.bbiAssetExportWebp = New DevExpress.XtraBars.BarButtonItem
        Me.bbiAssetBatchRename = New DevExpress.XtraBars.BarButtonItem
        Me.bbiAssetEditTags = New DevExpress.XtraBars.BarButtonItem
        Me.bbiAssetToggleFavorite = New DevExpress.XtraBars.BarButtonItem
        Me.bbiAssetDelete = New DevExpress.XtraBars.BarButtonItem
        Me.pmTree = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.bbiTreeNewFolder = New DevExpress.XtraBars.BarButtonItem
        Me.bbiTreeRenameFolder = New DevExpress.XtraBars.BarButtonItem
        Me.bbiTreeDeleteFolder = New DevExpress.XtraBars.BarButtonItem
        Me.bbiTreeOpenExplorer = New DevExpress.XtraBars.BarButtonItem
        Me.bbiTreeCopyPath = New DevExpress.XtraBars.BarButtonItem
        Me.bbiTreeRemoveLibrary = New DevExpress.XtraBars.BarButtonItem
        Me.bbiTreeChangeInbox = New DevExpress.XtraBars.BarButtonItem
        Me.bbiTreeRefresh = New DevExpress.XtraBars.BarButtonItem
        Me.svgTreeIcons = New DevExpress.Utils.SvgImageCollection(Me.components)
        Me.tmrSearchDebounce = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTagSave = New System.Windows.Forms.Timer(Me.components)
        Me.tmrMemoSave = New System.Windows.Forms.Timer(Me.components)
        Me.tmrThumbUiFlush = New System.Windows.Forms.Timer(Me.components)
        Me.pnlFilterBar = New DevExpress.XtraEditors.PanelControl
        Me.txtSearch = New DevExpress.XtraEditors.TextEdit
        Me.btnClearSearch = New DevExpress.XtraEditors.SimpleButton
        Me.cmbFormatFilter = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cmbSizeFilter = New DevExpress.XtraEditors.ComboBoxEdit
        Me.chkFavoritesOnly = New DevExpress.XtraEditors.CheckEdit
        Me.cmbTagFilter = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cmbSortField = New DevExpress.XtraEditors.ComboBoxEdit
        Me.splOuter = New DevExpress.XtraEditors.SplitContainerControl
        Me.treFolders = New DevExpress.XtraTreeList.TreeList
        Me.colFolderName = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.splInner = New DevExpress.XtraEditors.SplitContainerControl
        Me.pnlCenterTop = New DevExpress.XtraEditors.PanelControl
        Me.lblItemStats = New DevExpress.XtraEditors.LabelControl
        Me.lblThumbSizeCaption = New DevExpress.XtraEditors.LabelControl
        Me.trkThumbSize = New DevExpress.XtraEditors.TrackBarControl
        Me.lblThumbSizeValue = New DevExpress.XtraEditors.LabelControl
        Me.pnlGridHost = New DevExpress.XtraEditors.PanelControl
        Me.grdAssets = New DevExpress.XtraGrid.GridControl
        Me.wevAssets = New DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView
        Me.colAssetThumb = New DevExpress.XtraGrid.Columns.GridColumn
        Me.colAssetTitle = New DevExpress.XtraGrid.Columns.GridColumn
        Me.colAssetDesc = New DevExpress.XtraGrid.Columns.GridColumn
        Me.pnlEmptyOverlay = New DevExpress.XtraEditors.PanelControl
        Me.lblEmptyIcon = New DevExpress.XtraEditors.LabelControl
        Me.lblEmptyTitle = New DevExpress.XtraEditors.LabelControl
        Me.lblEmptyActionHint = New DevExpress.XtraEditors.LabelControl
        Me.lblEmptySubtitle = New DevExpress.XtraEditors.LabelControl
        Me.splRightVertical = New DevExpress.XtraEditors.SplitContainerControl
        Me.picPreview = New DevExpress.XtraEditors.PictureEdit
        Me.pnlInspectorHeader = New DevExpress.XtraEditors.PanelControl
        Me.lblMetaFileName = New DevExpress.XtraEditors.LabelControl
        Me.pnlInspector = New DevExpress.XtraEditors.XtraScrollableControl
        Me.lblMetaFormatCaption = New DevExpress.XtraEditors.LabelControl
        Me.lblMetaFormat = New DevExpress.XtraEditors.LabelControl
        Me.lblMetaDimCaption = New DevExpress.XtraEditors.LabelControl
        Me.lblMetaDimensions = New DevExpress.XtraEditors.LabelControl
        Me.lblMetaSizeCaption = New DevExpress.XtraEditors.LabelControl
        Me.lblMetaSize = New DevExpress.XtraEditors.LabelControl
        Me.lblMetaDateCaption = New DevExpress.XtraEditors.LabelControl
        Me.lblMetaModified = New DevExpress.XtraEditors.LabelControl
        Me.lblMetaPathCaption = New DevExpress.XtraEditors.LabelControl
        Me.txtMetaPath = New DevExpress.XtraEditors.TextEdit
        Me.lblMetaTagsCaption = New DevExpress.XtraEditors.LabelControl
        Me.lblMetaSaveState = New DevExpress.XtraEditors.LabelControl
        Me.txtMetaTags = New DevExpress.XtraEditors.TextEdit
        Me.cmbQuickTagAdd = New DevExpress.XtraEditors.ComboBoxEdit
        Me.lblMetaMemoCaption = New DevExpress.XtraEditors.LabelControl
        Me.memMetaNotes = New DevExpress.XtraEditors.MemoEdit
        CType(Me.barManagerMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.riMainProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pmAsset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pmTree, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.svgTreeIcons, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlFilterBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFilterBar.SuspendLayout()
        CType(Me.txtSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbFormatFilter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSizeFilter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkFavoritesOnly.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTagFilter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSortField.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splOuter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splOuter.SuspendLayout()
        CType(Me.treFolders, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splInner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splInner.SuspendLayout()
        CType(Me.pnlCenterTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCenterTop.SuspendLayout()
        CType(Me.trkThumbSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkThumbSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlGridHost, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGridHost.SuspendLayout()
        CType(Me.grdAssets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.wevAssets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlEmptyOverlay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlEmptyOverlay.SuspendLayout()
        CType(Me.splRightVertical, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splRightVertical.SuspendLayout()
        CType(Me.picPreview.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlInspectorHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlInspectorHeader.SuspendLayout()
        Me.pnlInspector.SuspendLayout()
        CType(Me.txtMetaPath.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMetaTags.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbQuickTagAdd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.memMetaNotes.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'barManagerMain
        '
        Me.barManagerMain.AllowCustomization = False
        Me.barManagerMain.AllowMoveBarOnToolbar = False
        Me.barManagerMain.AllowQuickCustomization = False
        Me.barManagerMain.AllowShowToolbarsPopup = False
        Me.barManagerMain.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.barMainMenu, Me.barMainToolbar, Me.barStatus, Me.barTreeHeader, Me.barPreviewHeader, Me.barInspectorActions})
        Me.barManagerMain.DockControls.Add(Me.barDockControlTop)
        Me.barManagerMain.DockControls.Add(Me.barDockControlBottom)
        Me.barManagerMain.DockControls.Add(Me.barDockControlLeft)
        Me.barManagerMain.DockControls.Add(Me.barDockControlRight)
        Me.barManagerMain.DockControls.Add(Me.sbdcTreeHeader)
        Me.barManagerMain.DockControls.Add(Me.sbdcPreviewHeader)
        Me.barManagerMain.DockControls.Add(Me.sbdcInspectorActions)
        Me.barManagerMain.Form = Me
        Me.barManagerMain.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bsiMenuFile, Me.bsiMenuEdit, Me.bsiMenuView, Me.bsiMenuTools, Me.bsiMenuHelp, Me.bbiToggleLibraryPane, Me.bbiMenuToggleLibraryPane, Me.bbiImportFiles, Me.bbiAddLibrary, Me.bbiBatchRename, Me.bbiUndoRename, Me.bbiExportWebp, Me.bbiRefresh, Me.bbiSettings, Me.bbiToolbarManual, Me.bbiOpenActiveFolder, Me.bbiExit, Me.bbiViewBgChecker, Me.bbiViewBgWhite, Me.bbiViewBgDark, Me.bbiViewZoomFit, Me.bbiViewZoomActual, Me.bbiResetFilters, Me.bbiOpenOnlineManual, Me.bbiCheckLatestVersion, Me.bbiOpenDalrilinSite, Me.bbiAbout, Me.bbiToolbarCheckLatest, Me.bsiStatusText, Me.beiMainProgress, Me.bbiCancelMain, Me.bsiActiveFolderPath, Me.bbiDalrilinCredit, Me.bsiTreeAdd, Me.bbiTreeAddLibrary, Me.bbiTreeAddSubFolder, Me.bbiTreeMiniRename, Me.bbiTreeMiniDelete, Me.bsiPreviewTitle, Me.bbiPrevBgChecker, Me.bbiPrevBgWhite, Me.bbiPrevBgDark, Me.bbiPrevZoomFit, Me.bbiPrevZoomActual, Me.bbiInspectorFavorite, Me.bbiInspectorCopyPath, Me.bbiInspectorCopyImgTag, Me.bbiAssetOpenDefault, Me.bbiAssetOpenExplorer, Me.bbiAssetCopyPath, Me.bbiAssetCopyImgTag, Me.bbiAssetCopyImage, Me.bbiAssetExportWebp, Me.bbiAssetBatchRename, Me.bbiAssetEditTags, Me.bbiAssetToggleFavorite, Me.bbiAssetDelete, Me.bbiTreeNewFolder, Me.bbiTreeRenameFolder, Me.bbiTreeDeleteFolder, Me.bbiTreeOpenExplorer, Me.bbiTreeCopyPath, Me.bbiTreeRemoveLibrary, Me.bbiTreeChangeInbox, Me.bbiTreeRefresh})
        Me.barManagerMain.MainMenu = Me.barMainMenu
        Me.barManagerMain.MaxItemId = 85
        Me.barManagerMain.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.riMainProgress})
        Me.barManagerMain.StatusBar = Me.barStatus
        '
        'barMainMenu
        '
        Me.barMainMenu.BarName = "MainMenu"
        Me.barMainMenu.DockCol = 0
        Me.barMainMenu.DockRow = 0
        Me.barMainMenu.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.barMainMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bsiMenuFile), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiMenuEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiMenuView), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiMenuTools), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiMenuHelp)})
        Me.barMainMenu.OptionsBar.AllowQuickCustomization = False
        Me.barMainMenu.OptionsBar.DrawDragBorder = False
        Me.barMainMenu.OptionsBar.MultiLine = True
        Me.barMainMenu.OptionsBar.UseWholeRow = True
        Me.barMainMenu.Text = "メインメニュー"
        '
        'barMainToolbar
        '
        Me.barMainToolbar.BarName = "MainToolbar"
        Me.barMainToolbar.DockCol = 0
        Me.barMainToolbar.DockRow = 1
        Me.barMainToolbar.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.barMainToolbar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiToggleLibraryPane), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiImportFiles, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiExportWebp, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiBatchRename), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiUndoRename), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiRefresh, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiSettings), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiToolbarManual), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiToolbarCheckLatest)})
        Me.barMainToolbar.OptionsBar.AllowQuickCustomization = False
        Me.barMainToolbar.OptionsBar.DrawDragBorder = False
        Me.barMainToolbar.OptionsBar.UseWholeRow = True
        Me.barMainToolbar.Text = "ツールバー"
        '
        'barStatus
        '
        Me.barStatus.BarName = "StatusBar"
        Me.barStatus.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.barStatus.DockCol = 0
        Me.barStatus.DockRow = 0
        Me.barStatus.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.barStatus.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bsiStatusText), New DevExpress.XtraBars.LinkPersistInfo(Me.beiMainProgress), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCancelMain), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiActiveFolderPath, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiDalrilinCredit)})
        Me.barStatus.OptionsBar.AllowQuickCustomization = False
        Me.barStatus.OptionsBar.DrawDragBorder = False
        Me.barStatus.OptionsBar.UseWholeRow = True
        Me.barStatus.Text = "ステータスバー"
        '
        'barTreeHeader
        '
        Me.barTreeHeader.BarName = "TreeHeaderBar"
        Me.barTreeHeader.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Standalone
        Me.barTreeHeader.DockCol = 0
        Me.barTreeHeader.DockRow = 0
        Me.barTreeHeader.DockStyle = DevExpress.XtraBars.BarDockStyle.Standalone
        Me.barTreeHeader.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bsiTreeAdd), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeMiniRename), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeMiniDelete)})
        Me.barTreeHeader.OptionsBar.AllowQuickCustomization = False
        Me.barTreeHeader.OptionsBar.DrawBorder = True
        Me.barTreeHeader.OptionsBar.DrawDragBorder = False
        Me.barTreeHeader.OptionsBar.UseWholeRow = True
        Me.barTreeHeader.StandaloneBarDockControl = Me.sbdcTreeHeader
        Me.barTreeHeader.Text = "ライブラリ管理"
        '
        'barPreviewHeader
        '
        Me.barPreviewHeader.BarName = "PreviewHeaderBar"
        Me.barPreviewHeader.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Standalone
        Me.barPreviewHeader.DockCol = 0
        Me.barPreviewHeader.DockRow = 0
        Me.barPreviewHeader.DockStyle = DevExpress.XtraBars.BarDockStyle.Standalone
        Me.barPreviewHeader.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bsiPreviewTitle), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiPrevBgChecker), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiPrevBgWhite), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiPrevBgDark), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiPrevZoomFit, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiPrevZoomActual)})
        Me.barPreviewHeader.OptionsBar.AllowQuickCustomization = False
        Me.barPreviewHeader.OptionsBar.DrawBorder = True
        Me.barPreviewHeader.OptionsBar.DrawDragBorder = False
        Me.barPreviewHeader.OptionsBar.UseWholeRow = True
        Me.barPreviewHeader.StandaloneBarDockControl = Me.sbdcPreviewHeader
        Me.barPreviewHeader.Text = "プレビュー切替"
        '
        'barInspectorActions
        '
        Me.barInspectorActions.BarName = "InspectorActionsBar"
        Me.barInspectorActions.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Standalone
        Me.barInspectorActions.DockCol = 0
        Me.barInspectorActions.DockRow = 0
        Me.barInspectorActions.DockStyle = DevExpress.XtraBars.BarDockStyle.Standalone
        Me.barInspectorActions.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiInspectorFavorite), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiInspectorCopyPath, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiInspectorCopyImgTag)})
        Me.barInspectorActions.OptionsBar.AllowQuickCustomization = False
        Me.barInspectorActions.OptionsBar.DrawBorder = True
        Me.barInspectorActions.OptionsBar.DrawDragBorder = False
        Me.barInspectorActions.OptionsBar.UseWholeRow = True
        Me.barInspectorActions.StandaloneBarDockControl = Me.sbdcInspectorActions
        Me.barInspectorActions.Text = "画像クイック操作"
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.barManagerMain
        Me.barDockControlTop.Size = New System.Drawing.Size(1020, 56)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 704)
        Me.barDockControlBottom.Manager = Me.barManagerMain
        Me.barDockControlBottom.Size = New System.Drawing.Size(1020, 26)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 56)
        Me.barDockControlLeft.Manager = Me.barManagerMain
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 648)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1020, 56)
        Me.barDockControlRight.Manager = Me.barManagerMain
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 648)
        '
        'sbdcTreeHeader
        '
        Me.sbdcTreeHeader.AutoSize = True
        Me.sbdcTreeHeader.CausesValidation = False
        Me.sbdcTreeHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.sbdcTreeHeader.Location = New System.Drawing.Point(0, 0)
        Me.sbdcTreeHeader.Manager = Me.barManagerMain
        Me.sbdcTreeHeader.Name = "sbdcTreeHeader"
        Me.sbdcTreeHeader.Size = New System.Drawing.Size(196, 30)
        '
        'sbdcPreviewHeader
        '
        Me.sbdcPreviewHeader.AutoSize = True
        Me.sbdcPreviewHeader.CausesValidation = False
        Me.sbdcPreviewHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.sbdcPreviewHeader.Location = New System.Drawing.Point(0, 0)
        Me.sbdcPreviewHeader.Manager = Me.barManagerMain
        Me.sbdcPreviewHeader.Name = "sbdcPreviewHeader"
        Me.sbdcPreviewHeader.Size = New System.Drawing.Size(260, 30)
        '
        'sbdcInspectorActions
        '
        Me.sbdcInspectorActions.AutoSize = True
        Me.sbdcInspectorActions.CausesValidation = False
        Me.sbdcInspectorActions.Dock = System.Windows.Forms.DockStyle.Top
        Me.sbdcInspectorActions.Location = New System.Drawing.Point(0, 28)
        Me.sbdcInspectorActions.Manager = Me.barManagerMain
        Me.sbdcInspectorActions.Name = "sbdcInspectorActions"
        Me.sbdcInspectorActions.Size = New System.Drawing.Size(260, 30)
        '
        'bsiMenuFile
        '
        Me.bsiMenuFile.Caption = "ファイル(&F)"
        Me.bsiMenuFile.Id = 20
        Me.bsiMenuFile.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiImportFiles), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAddLibrary), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiExportWebp, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiOpenActiveFolder, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiExit, True)})
        Me.bsiMenuFile.Name = "bsiMenuFile"
        '
        'bsiMenuEdit
        '
        Me.bsiMenuEdit.Caption = "編集(&E)"
        Me.bsiMenuEdit.Id = 21
        Me.bsiMenuEdit.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiBatchRename), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiUndoRename), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetCopyPath, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetCopyImgTag), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetCopyImage), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetEditTags, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetToggleFavorite), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetDelete, True)})
        Me.bsiMenuEdit.Name = "bsiMenuEdit"
        '
        'bsiMenuView
        '
        Me.bsiMenuView.Caption = "表示(&V)"
        Me.bsiMenuView.Id = 22
        Me.bsiMenuView.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiMenuToggleLibraryPane), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiRefresh, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiViewBgChecker, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiViewBgWhite), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiViewBgDark), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiViewZoomFit, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiViewZoomActual), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiResetFilters, True)})
        Me.bsiMenuView.Name = "bsiMenuView"
        '
        'bsiMenuTools
        '
        Me.bsiMenuTools.Caption = "ツール(&T)"
        Me.bsiMenuTools.Id = 23
        Me.bsiMenuTools.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiExportWebp), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiBatchRename), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiSettings, True)})
        Me.bsiMenuTools.Name = "bsiMenuTools"
        '
        'bsiMenuHelp
        '
        Me.bsiMenuHelp.Caption = "ヘルプ(&H)"
        Me.bsiMenuHelp.Id = 24
        Me.bsiMenuHelp.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiOpenOnlineManual), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiCheckLatestVersion), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiOpenDalrilinSite), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAbout, True)})
        Me.bsiMenuHelp.Name = "bsiMenuHelp"
        '
        'bbiToggleLibraryPane
        '
        Me.bbiToggleLibraryPane.Caption = "ライブラリ"
        Me.bbiToggleLibraryPane.Checked = True
        Me.bbiToggleLibraryPane.Hint = "左側のライブラリパネルの表示／非表示を切り替えます (Ctrl+B)"
        Me.bbiToggleLibraryPane.Id = 74
        Me.bbiToggleLibraryPane.Name = "bbiToggleLibraryPane"
        Me.bbiToggleLibraryPane.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiMenuToggleLibraryPane
        '
        Me.bbiMenuToggleLibraryPane.Caption = "ライブラリパネルを表示"
        Me.bbiMenuToggleLibraryPane.Checked = True
        Me.bbiMenuToggleLibraryPane.Hint = "左側のライブラリパネルの表示／非表示を切り替えます (Ctrl+B)"
        Me.bbiMenuToggleLibraryPane.Id = 75
        Me.bbiMenuToggleLibraryPane.Name = "bbiMenuToggleLibraryPane"
        '
        'bbiImportFiles
        '
        Me.bbiImportFiles.Caption = "画像取込"
        Me.bbiImportFiles.Hint = "画像ファイルを選択して現在のフォルダへ取り込みます (Ctrl+O)"
        Me.bbiImportFiles.Id = 25
        Me.bbiImportFiles.Name = "bbiImportFiles"
        Me.bbiImportFiles.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiAddLibrary
        '
        Me.bbiAddLibrary.Caption = "ライブラリフォルダを追加..."
        Me.bbiAddLibrary.Hint = "管理対象の素材フォルダをライブラリへ登録します"
        Me.bbiAddLibrary.Id = 26
        Me.bbiAddLibrary.Name = "bbiAddLibrary"
        '
        'bbiBatchRename
        '
        Me.bbiBatchRename.Caption = "一括リネーム"
        Me.bbiBatchRename.Enabled = False
        Me.bbiBatchRename.Hint = "選択画像またはフォルダ内の画像を一括リネームします (F2)"
        Me.bbiBatchRename.Id = 28
        Me.bbiBatchRename.Name = "bbiBatchRename"
        Me.bbiBatchRename.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiUndoRename
        '
        Me.bbiUndoRename.Caption = "元に戻す"
        Me.bbiUndoRename.Enabled = False
        Me.bbiUndoRename.Hint = "元に戻せる一括リネーム履歴はありません"
        Me.bbiUndoRename.Id = 29
        Me.bbiUndoRename.Name = "bbiUndoRename"
        Me.bbiUndoRename.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiExportWebp
        '
        Me.bbiExportWebp.Caption = "WebP書き出し"
        Me.bbiExportWebp.Enabled = False
        Me.bbiExportWebp.Hint = "選択画像を WebP 形式で別名書き出しします"
        Me.bbiExportWebp.Id = 30
        Me.bbiExportWebp.Name = "bbiExportWebp"
        Me.bbiExportWebp.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiRefresh
        '
        Me.bbiRefresh.Caption = "更新"
        Me.bbiRefresh.Hint = "フォルダツリーとサムネイル一覧を最新情報に更新します (F5)"
        Me.bbiRefresh.Id = 31
        Me.bbiRefresh.Name = "bbiRefresh"
        Me.bbiRefresh.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiSettings
        '
        Me.bbiSettings.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiSettings.Caption = "詳細設定"
        Me.bbiSettings.Hint = "インボックス・取り込み／持ち出し動作・サムネイルキャッシュ等の設定を開きます"
        Me.bbiSettings.Id = 61
        Me.bbiSettings.Name = "bbiSettings"
        Me.bbiSettings.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiToolbarManual
        '
        Me.bbiToolbarManual.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiToolbarManual.Caption = "オンラインマニュアル"
        Me.bbiToolbarManual.Hint = "オンラインマニュアル（https://vendor-web.example/help/web-asset-vault.html）をブラウザで開きます"
        Me.bbiToolbarManual.Id = 62
        Me.bbiToolbarManual.Name = "bbiToolbarManual"
        Me.bbiToolbarManual.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiOpenActiveFolder
        '
        Me.bbiOpenActiveFolder.Caption = "現在のフォルダをエクスプローラーで開く"
        Me.bbiOpenActiveFolder.Id = 33
        Me.bbiOpenActiveFolder.Name = "bbiOpenActiveFolder"
        '
        'bbiExit
        '
        Me.bbiExit.Caption = "終了(&X)"
        Me.bbiExit.Id = 34
        Me.bbiExit.Name = "bbiExit"
        '
        'bbiViewBgChecker
        '
        Me.bbiViewBgChecker.Caption = "プレビュー背景：透過チェッカー"
        Me.bbiViewBgChecker.Checked = True
        Me.bbiViewBgChecker.Id = 35
        Me.bbiViewBgChecker.Name = "bbiViewBgChecker"
        '
        'bbiViewBgWhite
        '
        Me.bbiViewBgWhite.Caption = "プレビュー背景：白"
        Me.bbiViewBgWhite.Id = 36
        Me.bbiViewBgWhite.Name = "bbiViewBgWhite"
        '
        'bbiViewBgDark
        '
        Me.bbiViewBgDark.Caption = "プレビュー背景：ダーク"
        Me.bbiViewBgDark.Id = 37
        Me.bbiViewBgDark.Name = "bbiViewBgDark"
        '
        'bbiViewZoomFit
        '
        Me.bbiViewZoomFit.Caption = "プレビュー表示：全体表示"
        Me.bbiViewZoomFit.Checked = True
        Me.bbiViewZoomFit.Id = 38
        Me.bbiViewZoomFit.Name = "bbiViewZoomFit"
        '
        'bbiViewZoomActual
        '
        Me.bbiViewZoomActual.Caption = "プレビュー表示：原寸大 (100%)"
        Me.bbiViewZoomActual.Id = 39
        Me.bbiViewZoomActual.Name = "bbiViewZoomActual"
        '
        'bbiResetFilters
        '
        Me.bbiResetFilters.Caption = "検索・フィルタをすべてリセット"
        Me.bbiResetFilters.Id = 40
        Me.bbiResetFilters.Name = "bbiResetFilters"
        '
        'bbiOpenOnlineManual
        '
        Me.bbiOpenOnlineManual.Caption = "オンラインマニュアルを開く"
        Me.bbiOpenOnlineManual.Hint = "オンラインマニュアル（https://vendor-web.example/help/web-asset-vault.html）をブラウザで開きます"
        Me.bbiOpenOnlineManual.Id = 60
        Me.bbiOpenOnlineManual.Name = "bbiOpenOnlineManual"
        '
        'bbiCheckLatestVersion
        '
        Me.bbiCheckLatestVersion.Caption = "最新版を確認"
        Me.bbiCheckLatestVersion.Hint = "WELDALIA フリーソフト配布ページ（https://vendor-web.example/freesoft/）をブラウザで開きます"
        Me.bbiCheckLatestVersion.Id = 41
        Me.bbiCheckLatestVersion.Name = "bbiCheckLatestVersion"
        '
        'bbiOpenDalrilinSite
        '
        Me.bbiOpenDalrilinSite.Caption = "WELDALIA公式サイトを開く"
        Me.bbiOpenDalrilinSite.Hint = "WELDALIA公式サイト（https://vendor-web.example/）をブラウザで開きます"
        Me.bbiOpenDalrilinSite.Id = 42
        Me.bbiOpenDalrilinSite.Name = "bbiOpenDalrilinSite"
        '
        'bbiAbout
        '
        Me.bbiAbout.Caption = "このソフトについて"
        Me.bbiAbout.Id = 43
        Me.bbiAbout.Name = "bbiAbout"
        '
        'bbiToolbarCheckLatest
        '
        Me.bbiToolbarCheckLatest.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiToolbarCheckLatest.Caption = "最新版を確認"
        Me.bbiToolbarCheckLatest.Hint = "WELDALIA フリーソフト配布ページ（https://vendor-web.example/freesoft/）をブラウザで開きます"
        Me.bbiToolbarCheckLatest.Id = 44
        Me.bbiToolbarCheckLatest.Name = "bbiToolbarCheckLatest"
        Me.bbiToolbarCheckLatest.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bsiTreeAdd
        '
        Me.bsiTreeAdd.Caption = "追加"
        Me.bsiTreeAdd.Hint = "ライブラリフォルダの追加、またはサブフォルダの新規作成"
        Me.bsiTreeAdd.Id = 76
        Me.bsiTreeAdd.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bsiTreeAdd.ItemAppearance.Normal.Options.UseFont = True
        Me.bsiTreeAdd.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeAddLibrary), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeAddSubFolder)})
        Me.bsiTreeAdd.Name = "bsiTreeAdd"
        Me.bsiTreeAdd.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiTreeAddLibrary
        '
        Me.bbiTreeAddLibrary.Caption = "ライブラリフォルダを追加..."
        Me.bbiTreeAddLibrary.Hint = "管理対象の素材フォルダをライブラリへ登録します"
        Me.bbiTreeAddLibrary.Id = 77
        Me.bbiTreeAddLibrary.Name = "bbiTreeAddLibrary"
        '
        'bbiTreeAddSubFolder
        '
        Me.bbiTreeAddSubFolder.Caption = "サブフォルダを新規作成..."
        Me.bbiTreeAddSubFolder.Hint = "選択中のフォルダ配下に新しいサブフォルダを作成します"
        Me.bbiTreeAddSubFolder.Id = 78
        Me.bbiTreeAddSubFolder.Name = "bbiTreeAddSubFolder"
        '
        'bbiTreeMiniRename
        '
        Me.bbiTreeMiniRename.Caption = "名前変更"
        Me.bbiTreeMiniRename.Enabled = False
        Me.bbiTreeMiniRename.Hint = "選択中のサブフォルダの名前を変更します (F2)"
        Me.bbiTreeMiniRename.Id = 79
        Me.bbiTreeMiniRename.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bbiTreeMiniRename.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiTreeMiniRename.Name = "bbiTreeMiniRename"
        Me.bbiTreeMiniRename.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiTreeMiniDelete
        '
        Me.bbiTreeMiniDelete.Caption = "削除"
        Me.bbiTreeMiniDelete.Enabled = False
        Me.bbiTreeMiniDelete.Hint = "選択中のサブフォルダをごみ箱へ移動、またはライブラリを登録解除します"
        Me.bbiTreeMiniDelete.Id = 80
        Me.bbiTreeMiniDelete.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bbiTreeMiniDelete.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiTreeMiniDelete.Name = "bbiTreeMiniDelete"
        Me.bbiTreeMiniDelete.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bsiPreviewTitle
        '
        Me.bsiPreviewTitle.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.bsiPreviewTitle.Caption = "プレビュー"
        Me.bsiPreviewTitle.Id = 65
        Me.bsiPreviewTitle.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.bsiPreviewTitle.ItemAppearance.Normal.Options.UseFont = True
        Me.bsiPreviewTitle.Name = "bsiPreviewTitle"
        '
        'bbiPrevBgChecker
        '
        Me.bbiPrevBgChecker.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiPrevBgChecker.Caption = "透過"
        Me.bbiPrevBgChecker.Checked = True
        Me.bbiPrevBgChecker.GroupIndex = 1
        Me.bbiPrevBgChecker.Hint = "プレビュー背景：透過チェッカー"
        Me.bbiPrevBgChecker.Id = 66
        Me.bbiPrevBgChecker.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bbiPrevBgChecker.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiPrevBgChecker.Name = "bbiPrevBgChecker"
        Me.bbiPrevBgChecker.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        '
        'bbiPrevBgWhite
        '
        Me.bbiPrevBgWhite.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiPrevBgWhite.Caption = "白"
        Me.bbiPrevBgWhite.GroupIndex = 1
        Me.bbiPrevBgWhite.Hint = "プレビュー背景：白"
        Me.bbiPrevBgWhite.Id = 67
        Me.bbiPrevBgWhite.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bbiPrevBgWhite.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiPrevBgWhite.Name = "bbiPrevBgWhite"
        Me.bbiPrevBgWhite.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        '
        'bbiPrevBgDark
        '
        Me.bbiPrevBgDark.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiPrevBgDark.Caption = "暗"
        Me.bbiPrevBgDark.GroupIndex = 1
        Me.bbiPrevBgDark.Hint = "プレビュー背景：ダーク"
        Me.bbiPrevBgDark.Id = 68
        Me.bbiPrevBgDark.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bbiPrevBgDark.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiPrevBgDark.Name = "bbiPrevBgDark"
        Me.bbiPrevBgDark.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        '
        'bbiPrevZoomFit
        '
        Me.bbiPrevZoomFit.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiPrevZoomFit.Caption = "全体"
        Me.bbiPrevZoomFit.Checked = True
        Me.bbiPrevZoomFit.GroupIndex = 2
        Me.bbiPrevZoomFit.Hint = "プレビュー表示：全体表示"
        Me.bbiPrevZoomFit.Id = 69
        Me.bbiPrevZoomFit.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bbiPrevZoomFit.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiPrevZoomFit.Name = "bbiPrevZoomFit"
        Me.bbiPrevZoomFit.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        '
        'bbiPrevZoomActual
        '
        Me.bbiPrevZoomActual.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiPrevZoomActual.Caption = "100%"
        Me.bbiPrevZoomActual.GroupIndex = 2
        Me.bbiPrevZoomActual.Hint = "プレビュー表示：原寸大 (100%)"
        Me.bbiPrevZoomActual.Id = 70
        Me.bbiPrevZoomActual.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bbiPrevZoomActual.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiPrevZoomActual.Name = "bbiPrevZoomActual"
        Me.bbiPrevZoomActual.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        '
        'bbiInspectorFavorite
        '
        Me.bbiInspectorFavorite.Caption = "お気に入り"
        Me.bbiInspectorFavorite.Enabled = False
        Me.bbiInspectorFavorite.Hint = "選択画像のお気に入り★を切り替え"
        Me.bbiInspectorFavorite.Id = 71
        Me.bbiInspectorFavorite.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bbiInspectorFavorite.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiInspectorFavorite.Name = "bbiInspectorFavorite"
        Me.bbiInspectorFavorite.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiInspectorCopyPath
        '
        Me.bbiInspectorCopyPath.Caption = "パス"
        Me.bbiInspectorCopyPath.Enabled = False
        Me.bbiInspectorCopyPath.Hint = "選択画像のファイルパスをクリップボードへコピー"
        Me.bbiInspectorCopyPath.Id = 72
        Me.bbiInspectorCopyPath.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bbiInspectorCopyPath.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiInspectorCopyPath.Name = "bbiInspectorCopyPath"
        Me.bbiInspectorCopyPath.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bbiInspectorCopyImgTag
        '
        Me.bbiInspectorCopyImgTag.Caption = "<img>タグ"
        Me.bbiInspectorCopyImgTag.Enabled = False
        Me.bbiInspectorCopyImgTag.Hint = "HTML <img> タグ（width/height自動取得）をクリップボードへコピー"
        Me.bbiInspectorCopyImgTag.Id = 73
        Me.bbiInspectorCopyImgTag.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.bbiInspectorCopyImgTag.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiInspectorCopyImgTag.Name = "bbiInspectorCopyImgTag"
        Me.bbiInspectorCopyImgTag.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'bsiStatusText
        '
        Me.bsiStatusText.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.bsiStatusText.Caption = "準備完了"
        Me.bsiStatusText.Id = 45
        Me.bsiStatusText.Name = "bsiStatusText"
        '
        'beiMainProgress
        '
        Me.beiMainProgress.Caption = ""
        Me.beiMainProgress.Edit = Me.riMainProgress
        Me.beiMainProgress.EditValue = 0
        Me.beiMainProgress.EditWidth = 140
        Me.beiMainProgress.Id = 46
        Me.beiMainProgress.Name = "beiMainProgress"
        Me.beiMainProgress.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'riMainProgress
        '
        Me.riMainProgress.Name = "riMainProgress"
        Me.riMainProgress.ShowTitle = True
        '
        'bbiCancelMain
        '
        Me.bbiCancelMain.Caption = "キャンセル"
        Me.bbiCancelMain.Enabled = False
        Me.bbiCancelMain.Id = 47
        Me.bbiCancelMain.Name = "bbiCancelMain"
        Me.bbiCancelMain.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        Me.bbiCancelMain.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'bsiActiveFolderPath
        '
        Me.bsiActiveFolderPath.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.bsiActiveFolderPath.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.bsiActiveFolderPath.Caption = "表示中：インボックス（未整理）"
        Me.bsiActiveFolderPath.Hint = "クリックすると現在のフォルダをエクスプローラーで開きます"
        Me.bsiActiveFolderPath.Id = 48
        Me.bsiActiveFolderPath.ItemAppearance.Normal.Options.UseTextOptions = True
        Me.bsiActiveFolderPath.ItemAppearance.Normal.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        Me.bsiActiveFolderPath.Name = "bsiActiveFolderPath"
        '
        'bbiDalrilinCredit
        '
        Me.bbiDalrilinCredit.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.bbiDalrilinCredit.Caption = "提供：HP作成ソフト WELDALIA（https://vendor-web.example/）"
        Me.bbiDalrilinCredit.Hint = "クリックしてWELDALIA公式サイトを開く"
        Me.bbiDalrilinCredit.Id = 49
        Me.bbiDalrilinCredit.ItemAppearance.Hovered.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Underline)
        Me.bbiDalrilinCredit.ItemAppearance.Hovered.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(138, Byte), Integer))
        Me.bbiDalrilinCredit.ItemAppearance.Hovered.Options.UseFont = True
        Me.bbiDalrilinCredit.ItemAppearance.Hovered.Options.UseForeColor = True
        Me.bbiDalrilinCredit.ItemAppearance.Normal.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Underline)
        Me.bbiDalrilinCredit.ItemAppearance.Normal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.bbiDalrilinCredit.ItemAppearance.Normal.Options.UseFont = True
        Me.bbiDalrilinCredit.ItemAppearance.Normal.Options.UseForeColor = True
        Me.bbiDalrilinCredit.ItemAppearance.Pressed.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Underline)
        Me.bbiDalrilinCredit.ItemAppearance.Pressed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(138, Byte), Integer))
        Me.bbiDalrilinCredit.ItemAppearance.Pressed.Options.UseFont = True
        Me.bbiDalrilinCredit.ItemAppearance.Pressed.Options.UseForeColor = True
        Me.bbiDalrilinCredit.Name = "bbiDalrilinCredit"
        Me.bbiDalrilinCredit.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        '
        'bbiAssetOpenDefault
        '
        Me.bbiAssetOpenDefault.Caption = "既定アプリで開く"
        Me.bbiAssetOpenDefault.Enabled = False
        Me.bbiAssetOpenDefault.Id = 50
        Me.bbiAssetOpenDefault.Name = "bbiAssetOpenDefault"
        '
        'bbiAssetOpenExplorer
        '
        Me.bbiAssetOpenExplorer.Caption = "エクスプローラーで場所を開く"
        Me.bbiAssetOpenExplorer.Enabled = False
        Me.bbiAssetOpenExplorer.Id = 3
        Me.bbiAssetOpenExplorer.Name = "bbiAssetOpenExplorer"
        '
        'bbiAssetCopyPath
        '
        Me.bbiAssetCopyPath.Caption = "ファイルパスをコピー"
        Me.bbiAssetCopyPath.Enabled = False
        Me.bbiAssetCopyPath.Id = 1
        Me.bbiAssetCopyPath.Name = "bbiAssetCopyPath"
        '
        'bbiAssetCopyImgTag
        '
        Me.bbiAssetCopyImgTag.Caption = "HTML <img> タグをコピー（width/height自動取得）"
        Me.bbiAssetCopyImgTag.Enabled = False
        Me.bbiAssetCopyImgTag.Id = 2
        Me.bbiAssetCopyImgTag.Name = "bbiAssetCopyImgTag"
        '
        'bbiAssetCopyImage
        '
        Me.bbiAssetCopyImage.Caption = "画像をクリップボードへコピー"
        Me.bbiAssetCopyImage.Enabled = False
        Me.bbiAssetCopyImage.Id = 51
        Me.bbiAssetCopyImage.Name = "bbiAssetCopyImage"
        '
        'bbiAssetExportWebp
        '
        Me.bbiAssetExportWebp.Caption = "選択画像をWebPで別名書き出し..."
        Me.bbiAssetExportWebp.Enabled = False
        Me.bbiAssetExportWebp.Id = 4
        Me.bbiAssetExportWebp.Name = "bbiAssetExportWebp"
        '
        'bbiAssetBatchRename
        '
        Me.bbiAssetBatchRename.Caption = "一括リネーム..."
        Me.bbiAssetBatchRename.Enabled = False
        Me.bbiAssetBatchRename.Id = 5
        Me.bbiAssetBatchRename.Name = "bbiAssetBatchRename"
        '
        'bbiAssetEditTags
        '
        Me.bbiAssetEditTags.Caption = "タグを編集..."
        Me.bbiAssetEditTags.Enabled = False
        Me.bbiAssetEditTags.Id = 52
        Me.bbiAssetEditTags.Name = "bbiAssetEditTags"
        '
        'bbiAssetToggleFavorite
        '
        Me.bbiAssetToggleFavorite.Caption = "お気に入り★を切り替え"
        Me.bbiAssetToggleFavorite.Enabled = False
        Me.bbiAssetToggleFavorite.Id = 6
        Me.bbiAssetToggleFavorite.Name = "bbiAssetToggleFavorite"
        '
        'bbiAssetDelete
        '
        Me.bbiAssetDelete.Caption = "ごみ箱へ移動..."
        Me.bbiAssetDelete.Enabled = False
        Me.bbiAssetDelete.Id = 7
        Me.bbiAssetDelete.Name = "bbiAssetDelete"
        '
        'pmAsset
        '
        Me.pmAsset.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetOpenDefault), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetOpenExplorer), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetCopyPath, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetCopyImgTag), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetCopyImage), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetExportWebp, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetBatchRename), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetEditTags, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetToggleFavorite), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiAssetDelete, True)})
        Me.pmAsset.Manager = Me.barManagerMain
        Me.pmAsset.Name = "pmAsset"
        '
        'bbiTreeNewFolder
        '
        Me.bbiTreeNewFolder.Caption = "新規サブフォルダを作成..."
        Me.bbiTreeNewFolder.Id = 10
        Me.bbiTreeNewFolder.Name = "bbiTreeNewFolder"
        '
        'bbiTreeRenameFolder
        '
        Me.bbiTreeRenameFolder.Caption = "フォルダ名を変更 (F2)..."
        Me.bbiTreeRenameFolder.Enabled = False
        Me.bbiTreeRenameFolder.Id = 11
        Me.bbiTreeRenameFolder.Name = "bbiTreeRenameFolder"
        '
        'bbiTreeDeleteFolder
        '
        Me.bbiTreeDeleteFolder.Caption = "フォルダをごみ箱へ移動..."
        Me.bbiTreeDeleteFolder.Enabled = False
        Me.bbiTreeDeleteFolder.Id = 12
        Me.bbiTreeDeleteFolder.Name = "bbiTreeDeleteFolder"
        '
        'bbiTreeOpenExplorer
        '
        Me.bbiTreeOpenExplorer.Caption = "エクスプローラーで場所を開く"
        Me.bbiTreeOpenExplorer.Id = 13
        Me.bbiTreeOpenExplorer.Name = "bbiTreeOpenExplorer"
        '
        'bbiTreeCopyPath
        '
        Me.bbiTreeCopyPath.Caption = "フォルダパスをコピー"
        Me.bbiTreeCopyPath.Id = 53
        Me.bbiTreeCopyPath.Name = "bbiTreeCopyPath"
        '
        'bbiTreeRemoveLibrary
        '
        Me.bbiTreeRemoveLibrary.Caption = "ライブラリから登録解除"
        Me.bbiTreeRemoveLibrary.Enabled = False
        Me.bbiTreeRemoveLibrary.Id = 14
        Me.bbiTreeRemoveLibrary.Name = "bbiTreeRemoveLibrary"
        '
        'bbiTreeChangeInbox
        '
        Me.bbiTreeChangeInbox.Caption = "インボックスフォルダを変更..."
        Me.bbiTreeChangeInbox.Id = 15
        Me.bbiTreeChangeInbox.Name = "bbiTreeChangeInbox"
        '
        'bbiTreeRefresh
        '
        Me.bbiTreeRefresh.Caption = "ツリーを最新情報に更新"
        Me.bbiTreeRefresh.Id = 16
        Me.bbiTreeRefresh.Name = "bbiTreeRefresh"
        '
        'pmTree
        '
        Me.pmTree.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeNewFolder), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeRenameFolder), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeDeleteFolder), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeOpenExplorer, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeCopyPath), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeChangeInbox), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeRemoveLibrary, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiTreeRefresh, True)})
        Me.pmTree.Manager = Me.barManagerMain
        Me.pmTree.Name = "pmTree"
        '
        'svgTreeIcons
        '
        Me.svgTreeIcons.ImageSize = New System.Drawing.Size(16, 16)
        '
        'tmrSearchDebounce
        '
        Me.tmrSearchDebounce.Interval = 160
        '
        'tmrTagSave
        '
        Me.tmrTagSave.Interval = 600
        '
        'tmrMemoSave
        '
        Me.tmrMemoSave.Interval = 500
        '
        'tmrThumbUiFlush
        '
        Me.tmrThumbUiFlush.Interval = 65
        '
        'pnlFilterBar
        '
        Me.pnlFilterBar.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlFilterBar.Controls.Add(Me.cmbSortField)
        Me.pnlFilterBar.Controls.Add(Me.cmbTagFilter)
        Me.pnlFilterBar.Controls.Add(Me.chkFavoritesOnly)
        Me.pnlFilterBar.Controls.Add(Me.cmbSizeFilter)
        Me.pnlFilterBar.Controls.Add(Me.cmbFormatFilter)
        Me.pnlFilterBar.Controls.Add(Me.btnClearSearch)
        Me.pnlFilterBar.Controls.Add(Me.txtSearch)
        Me.pnlFilterBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFilterBar.Location = New System.Drawing.Point(0, 56)
        Me.pnlFilterBar.Name = "pnlFilterBar"
        Me.pnlFilterBar.Size = New System.Drawing.Size(1020, 38)
        Me.pnlFilterBar.TabIndex = 0
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(8, 6)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Properties.NullValuePrompt = "名前・タグ・メモ検索 (Ctrl+F)"
        Me.txtSearch.Size = New System.Drawing.Size(166, 24)
        Me.txtSearch.TabIndex = 0
        '
        'btnClearSearch
        '
        Me.btnClearSearch.Location = New System.Drawing.Point(176, 6)
        Me.btnClearSearch.Name = "btnClearSearch"
        Me.btnClearSearch.Size = New System.Drawing.Size(24, 26)
        Me.btnClearSearch.TabIndex = 1
        Me.btnClearSearch.Text = "×"
        Me.btnClearSearch.ToolTip = "検索キーワードをクリア"
        '
        'cmbFormatFilter
        '
        Me.cmbFormatFilter.Location = New System.Drawing.Point(206, 6)
        Me.cmbFormatFilter.Name = "cmbFormatFilter"
        Me.cmbFormatFilter.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbFormatFilter.Properties.Items.AddRange(New Object() {"形式: すべて", "WebP", "AVIF", "SVG", "PNG", "JPG", "GIF", "BMP", "ICO"})
        Me.cmbFormatFilter.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbFormatFilter.SelectedIndex = 0
        Me.cmbFormatFilter.Size = New System.Drawing.Size(108, 24)
        Me.cmbFormatFilter.TabIndex = 2
        '
        'cmbSizeFilter
        '
        Me.cmbSizeFilter.Location = New System.Drawing.Point(320, 6)
        Me.cmbSizeFilter.Name = "cmbSizeFilter"
        Me.cmbSizeFilter.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSizeFilter.Properties.Items.AddRange(New Object() {"容量: すべて", "50KB以上", "100KB以上", "200KB以上", "500KB以上", "1MB以上", "200KB未満（軽量）"})
        Me.cmbSizeFilter.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbSizeFilter.SelectedIndex = 0
        Me.cmbSizeFilter.Size = New System.Drawing.Size(142, 24)
        Me.cmbSizeFilter.TabIndex = 3
        '
        'chkFavoritesOnly
        '
        Me.chkFavoritesOnly.Location = New System.Drawing.Point(468, 9)
        Me.chkFavoritesOnly.Name = "chkFavoritesOnly"
        Me.chkFavoritesOnly.Properties.Caption = "★ お気に入りのみ"
        Me.chkFavoritesOnly.Size = New System.Drawing.Size(114, 20)
        Me.chkFavoritesOnly.TabIndex = 4
        '
        'cmbTagFilter
        '
        Me.cmbTagFilter.Location = New System.Drawing.Point(586, 6)
        Me.cmbTagFilter.Name = "cmbTagFilter"
        Me.cmbTagFilter.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbTagFilter.Properties.Items.AddRange(New Object() {"タグ: すべて"})
        Me.cmbTagFilter.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbTagFilter.SelectedIndex = 0
        Me.cmbTagFilter.Size = New System.Drawing.Size(134, 24)
        Me.cmbTagFilter.TabIndex = 5
        '
        'cmbSortField
        '
        Me.cmbSortField.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSortField.Location = New System.Drawing.Point(852, 6)
        Me.cmbSortField.Name = "cmbSortField"
        Me.cmbSortField.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSortField.Properties.Items.AddRange(New Object() {"名前順 (昇順)", "名前順 (降順)", "更新日時 (新しい順)", "更新日時 (古い順)", "容量 (大きい順)", "容量 (小さい順)", "形式順"})
        Me.cmbSortField.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbSortField.SelectedIndex = 0
        Me.cmbSortField.Size = New System.Drawing.Size(160, 24)
        Me.cmbSortField.TabIndex = 6
        '
        'splOuter
        '
        Me.splOuter.CollapsePanel = DevExpress.XtraEditors.SplitCollapsePanel.Panel1
        Me.splOuter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splOuter.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel1
        Me.splOuter.Location = New System.Drawing.Point(0, 94)
        Me.splOuter.Name = "splOuter"
        '
        'splOuter.Panel1
        '
        Me.splOuter.Panel1.Controls.Add(Me.treFolders)
        Me.splOuter.Panel1.Controls.Add(Me.sbdcTreeHeader)
        Me.splOuter.Panel1.MinSize = 185
        '
        'splOuter.Panel2
        '
        Me.splOuter.Panel2.Controls.Add(Me.splInner)
        Me.splOuter.Panel2.MinSize = 580
        Me.splOuter.Size = New System.Drawing.Size(1020, 610)
        Me.splOuter.SplitterPosition = 196
        Me.splOuter.TabIndex = 1
        '
        'treFolders
        '
        Me.treFolders.AllowDrop = True
        Me.treFolders.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.treFolders.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.colFolderName})
        Me.treFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treFolders.Location = New System.Drawing.Point(0, 30)
        Me.treFolders.Name = "treFolders"
        Me.treFolders.OptionsBehavior.Editable = False
        Me.treFolders.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.treFolders.OptionsView.ShowColumns = False
        Me.treFolders.OptionsView.ShowHorzLines = False
        Me.treFolders.OptionsView.ShowIndicator = False
        Me.treFolders.OptionsView.ShowVertLines = False
        Me.treFolders.RowHeight = 25
        Me.treFolders.SelectImageList = Me.svgTreeIcons
        Me.treFolders.Size = New System.Drawing.Size(196, 580)
        Me.treFolders.TabIndex = 1
        '
        'colFolderName
        '
        Me.colFolderName.Caption = "フォルダ"
        Me.colFolderName.FieldName = "DisplayName"
        Me.colFolderName.Name = "colFolderName"
        Me.colFolderName.Visible = True
        Me.colFolderName.VisibleIndex = 0
        '
        'splInner
        '
        Me.splInner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splInner.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel2
        Me.splInner.Location = New System.Drawing.Point(0, 0)
        Me.splInner.Name = "splInner"
        '
        'splInner.Panel1
        '
        Me.splInner.Panel1.Controls.Add(Me.pnlGridHost)
        Me.splInner.Panel1.Controls.Add(Me.pnlCenterTop)
        Me.splInner.Panel1.MinSize = 340
        '
        'splInner.Panel2
        '
        Me.splInner.Panel2.Controls.Add(Me.splRightVertical)
        Me.splInner.Panel2.MinSize = 248
        Me.splInner.Size = New System.Drawing.Size(819, 610)
        Me.splInner.SplitterPosition = 260
        Me.splInner.TabIndex = 0
        '
        'pnlCenterTop
        '
        Me.pnlCenterTop.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlCenterTop.Controls.Add(Me.lblThumbSizeValue)
        Me.pnlCenterTop.Controls.Add(Me.trkThumbSize)
        Me.pnlCenterTop.Controls.Add(Me.lblThumbSizeCaption)
        Me.pnlCenterTop.Controls.Add(Me.lblItemStats)
        Me.pnlCenterTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCenterTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlCenterTop.Name = "pnlCenterTop"
        Me.pnlCenterTop.Size = New System.Drawing.Size(554, 30)
        Me.pnlCenterTop.TabIndex = 0
        '
        'lblItemStats
        '
        Me.lblItemStats.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.75!, System.Drawing.FontStyle.Bold)
        Me.lblItemStats.Appearance.Options.UseFont = True
        Me.lblItemStats.Location = New System.Drawing.Point(10, 7)
        Me.lblItemStats.Name = "lblItemStats"
        Me.lblItemStats.Size = New System.Drawing.Size(172, 16)
        Me.lblItemStats.TabIndex = 0
        Me.lblItemStats.Text = "表示 0件（全 0件）｜選択 0件"
        '
        'lblThumbSizeCaption
        '
        Me.lblThumbSizeCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblThumbSizeCaption.Appearance.Options.UseFont = True
        Me.lblThumbSizeCaption.Location = New System.Drawing.Point(344, 7)
        Me.lblThumbSizeCaption.Name = "lblThumbSizeCaption"
        Me.lblThumbSizeCaption.Size = New System.Drawing.Size(42, 16)
        Me.lblThumbSizeCaption.TabIndex = 1
        Me.lblThumbSizeCaption.Text = "サイズ:"
        '
        'trkThumbSize
        '
        Me.trkThumbSize.EditValue = 144
        Me.trkThumbSize.Location = New System.Drawing.Point(388, 5)
        Me.trkThumbSize.Name = "trkThumbSize"
        Me.trkThumbSize.Properties.LargeChange = 32
        Me.trkThumbSize.Properties.Maximum = 256
        Me.trkThumbSize.Properties.Minimum = 64
        Me.trkThumbSize.Properties.SmallChange = 16
        Me.trkThumbSize.Properties.TickFrequency = 32
        Me.trkThumbSize.Properties.TickStyle = System.Windows.Forms.TickStyle.None
        Me.trkThumbSize.Size = New System.Drawing.Size(104, 20)
        Me.trkThumbSize.TabIndex = 2
        Me.trkThumbSize.Value = 144
        '
        'lblThumbSizeValue
        '
        Me.lblThumbSizeValue.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblThumbSizeValue.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.lblThumbSizeValue.Appearance.Options.UseFont = True
        Me.lblThumbSizeValue.Appearance.Options.UseForeColor = True
        Me.lblThumbSizeValue.Appearance.Options.UseTextOptions = True
        Me.lblThumbSizeValue.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.lblThumbSizeValue.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblThumbSizeValue.Location = New System.Drawing.Point(496, 7)
        Me.lblThumbSizeValue.Name = "lblThumbSizeValue"
        Me.lblThumbSizeValue.Size = New System.Drawing.Size(46, 16)
        Me.lblThumbSizeValue.TabIndex = 3
        Me.lblThumbSizeValue.Text = "144px"
        '
        'pnlGridHost
        '
        Me.pnlGridHost.AllowDrop = True
        Me.pnlGridHost.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlGridHost.Controls.Add(Me.pnlEmptyOverlay)
        Me.pnlGridHost.Controls.Add(Me.grdAssets)
        Me.pnlGridHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGridHost.Location = New System.Drawing.Point(0, 30)
        Me.pnlGridHost.Name = "pnlGridHost"
        Me.pnlGridHost.Size = New System.Drawing.Size(554, 580)
        Me.pnlGridHost.TabIndex = 1
        '
        'grdAssets
        '
        Me.grdAssets.AllowDrop = True
        Me.grdAssets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdAssets.Location = New System.Drawing.Point(0, 0)
        Me.grdAssets.MainView = Me.wevAssets
        Me.grdAssets.Name = "grdAssets"
        Me.grdAssets.Size = New System.Drawing.Size(554, 580)
        Me.grdAssets.TabIndex = 0
        Me.grdAssets.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.wevAssets})
        '
        'wevAssets
        '
        Me.wevAssets.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.wevAssets.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colAssetThumb, Me.colAssetTitle, Me.colAssetDesc})
        Me.wevAssets.ColumnSet.DescriptionColumn = Me.colAssetDesc
        Me.wevAssets.ColumnSet.ExtraLargeImageColumn = Me.colAssetThumb
        Me.wevAssets.ColumnSet.LargeImageColumn = Me.colAssetThumb
        Me.wevAssets.ColumnSet.MediumImageColumn = Me.colAssetThumb
        Me.wevAssets.ColumnSet.TextColumn = Me.colAssetTitle
        Me.wevAssets.GridControl = Me.grdAssets
        Me.wevAssets.Name = "wevAssets"
        Me.wevAssets.OptionsBehavior.Editable = False
        Me.wevAssets.OptionsSelection.AllowMarqueeSelection = True
        Me.wevAssets.OptionsSelection.ItemSelectionMode = DevExpress.XtraGrid.Views.WinExplorer.IconItemSelectionMode.Click
        Me.wevAssets.OptionsSelection.MultiSelect = True
        Me.wevAssets.OptionsView.ImageLayoutMode = DevExpress.Utils.Drawing.ImageLayoutMode.ZoomInside
        Me.wevAssets.OptionsView.Style = DevExpress.XtraGrid.Views.WinExplorer.WinExplorerViewStyle.ExtraLarge
        Me.wevAssets.OptionsViewStyles.ExtraLarge.ImageSize = New System.Drawing.Size(144, 144)
        Me.wevAssets.OptionsViewStyles.ExtraLarge.ItemWidth = 178
        Me.wevAssets.OptionsViewStyles.ExtraLarge.ShowDescription = DevExpress.Utils.DefaultBoolean.[True]
        '
        'colAssetThumb
        '
        Me.colAssetThumb.FieldName = "ThumbnailImage"
        Me.colAssetThumb.Name = "colAssetThumb"
        Me.colAssetThumb.Visible = True
        '
        'colAssetTitle
        '
        Me.colAssetTitle.FieldName = "DisplayTitle"
        Me.colAssetTitle.Name = "colAssetTitle"
        Me.colAssetTitle.Visible = True
        '
        'colAssetDesc
        '
        Me.colAssetDesc.FieldName = "DescriptionLine"
        Me.colAssetDesc.Name = "colAssetDesc"
        Me.colAssetDesc.Visible = True
        '
        'pnlEmptyOverlay
        '
        Me.pnlEmptyOverlay.AllowDrop = True
        Me.pnlEmptyOverlay.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlEmptyOverlay.Controls.Add(Me.lblEmptySubtitle)
        Me.pnlEmptyOverlay.Controls.Add(Me.lblEmptyActionHint)
        Me.pnlEmptyOverlay.Controls.Add(Me.lblEmptyTitle)
        Me.pnlEmptyOverlay.Controls.Add(Me.lblEmptyIcon)
        Me.pnlEmptyOverlay.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlEmptyOverlay.Location = New System.Drawing.Point(69, MaxLeftPaneLogicalWidth)
        Me.pnlEmptyOverlay.Name = "pnlEmptyOverlay"
        Me.pnlEmptyOverlay.Size = New System.Drawing.Size(416, 154)
        Me.pnlEmptyOverlay.TabIndex = 1
        Me.pnlEmptyOverlay.Visible = False
        '
        'lblEmptyIcon
        '
        Me.lblEmptyIcon.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblEmptyIcon.Appearance.Options.UseTextOptions = True
        Me.lblEmptyIcon.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblEmptyIcon.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblEmptyIcon.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblEmptyIcon.Location = New System.Drawing.Point(188, 20)
        Me.lblEmptyIcon.Name = "lblEmptyIcon"
        Me.lblEmptyIcon.Size = New System.Drawing.Size(40, 36)
        Me.lblEmptyIcon.TabIndex = 0
        Me.lblEmptyIcon.Text = ""
        '
        'lblEmptyTitle
        '
        Me.lblEmptyTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEmptyTitle.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblEmptyTitle.Appearance.Options.UseFont = True
        Me.lblEmptyTitle.Appearance.Options.UseTextOptions = True
        Me.lblEmptyTitle.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblEmptyTitle.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblEmptyTitle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblEmptyTitle.Location = New System.Drawing.Point(16, 62)
        Me.lblEmptyTitle.Name = "lblEmptyTitle"
        Me.lblEmptyTitle.Size = New System.Drawing.Size(384, 24)
        Me.lblEmptyTitle.TabIndex = 1
        Me.lblEmptyTitle.Text = "ここに画像・フォルダをドラッグ＆ドロップ"
        '
        'lblEmptyActionHint
        '
        Me.lblEmptyActionHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEmptyActionHint.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblEmptyActionHint.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.lblEmptyActionHint.Appearance.Options.UseFont = True
        Me.lblEmptyActionHint.Appearance.Options.UseForeColor = True
        Me.lblEmptyActionHint.Appearance.Options.UseTextOptions = True
        Me.lblEmptyActionHint.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblEmptyActionHint.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblEmptyActionHint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblEmptyActionHint.Location = New System.Drawing.Point(16, 89)
        Me.lblEmptyActionHint.Name = "lblEmptyActionHint"
        Me.lblEmptyActionHint.Size = New System.Drawing.Size(384, 22)
        Me.lblEmptyActionHint.TabIndex = 2
        Me.lblEmptyActionHint.Text = "（またはクリックして画像ファイルを選択）"
        '
        'lblEmptySubtitle
        '
        Me.lblEmptySubtitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEmptySubtitle.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.lblEmptySubtitle.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblEmptySubtitle.Appearance.Options.UseFont = True
        Me.lblEmptySubtitle.Appearance.Options.UseForeColor = True
        Me.lblEmptySubtitle.Appearance.Options.UseTextOptions = True
        Me.lblEmptySubtitle.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblEmptySubtitle.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.lblEmptySubtitle.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblEmptySubtitle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblEmptySubtitle.Location = New System.Drawing.Point(16, 115)
        Me.lblEmptySubtitle.Name = "lblEmptySubtitle"
        Me.lblEmptySubtitle.Size = New System.Drawing.Size(384, 24)
        Me.lblEmptySubtitle.TabIndex = 3
        Me.lblEmptySubtitle.Text = "WebP・AVIF・SVG・PNG・JPG・GIF・BMP・ICO 対応"
        '
        'splRightVertical
        '
        Me.splRightVertical.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splRightVertical.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel2
        Me.splRightVertical.Horizontal = False
        Me.splRightVertical.Location = New System.Drawing.Point(0, 0)
        Me.splRightVertical.Name = "splRightVertical"
        '
        'splRightVertical.Panel1
        '
        Me.splRightVertical.Panel1.Controls.Add(Me.picPreview)
        Me.splRightVertical.Panel1.Controls.Add(Me.sbdcPreviewHeader)
        Me.splRightVertical.Panel1.MinSize = 150
        '
        'splRightVertical.Panel2
        '
        Me.splRightVertical.Panel2.Controls.Add(Me.pnlInspector)
        Me.splRightVertical.Panel2.Controls.Add(Me.sbdcInspectorActions)
        Me.splRightVertical.Panel2.Controls.Add(Me.pnlInspectorHeader)
        Me.splRightVertical.Panel2.MinSize = 296
        Me.splRightVertical.Size = New System.Drawing.Size(260, 610)
        Me.splRightVertical.SplitterPosition = 334
        Me.splRightVertical.TabIndex = 0
        '
        'picPreview
        '
        Me.picPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picPreview.Location = New System.Drawing.Point(0, 30)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Properties.AllowScrollViaMouseDrag = True
        Me.picPreview.Properties.AllowZoomOnMouseWheel = DevExpress.Utils.DefaultBoolean.[True]
        Me.picPreview.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.picPreview.Properties.NullText = "画像を選択すると拡大表示されます"
        Me.picPreview.Properties.ShowMenu = False
        Me.picPreview.Properties.ShowScrollBars = True
        Me.picPreview.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        Me.picPreview.Size = New System.Drawing.Size(260, 241)
        Me.picPreview.TabIndex = 1
        '
        'pnlInspectorHeader
        '
        Me.pnlInspectorHeader.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlInspectorHeader.Controls.Add(Me.lblMetaFileName)
        Me.pnlInspectorHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInspectorHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlInspectorHeader.Name = "pnlInspectorHeader"
        Me.pnlInspectorHeader.Padding = New System.Windows.Forms.Padding(10, 6, 10, 2)
        Me.pnlInspectorHeader.Size = New System.Drawing.Size(260, 28)
        Me.pnlInspectorHeader.TabIndex = 0
        '
        'lblMetaFileName
        '
        Me.lblMetaFileName.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblMetaFileName.Appearance.Options.UseFont = True
        Me.lblMetaFileName.Appearance.Options.UseTextOptions = True
        Me.lblMetaFileName.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        Me.lblMetaFileName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblMetaFileName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMetaFileName.Location = New System.Drawing.Point(10, 6)
        Me.lblMetaFileName.Name = "lblMetaFileName"
        Me.lblMetaFileName.Size = New System.Drawing.Size(240, 20)
        Me.lblMetaFileName.TabIndex = 0
        Me.lblMetaFileName.Text = "未選択"
        '
        'pnlInspector
        '
        Me.pnlInspector.AutoScroll = True
        Me.pnlInspector.Controls.Add(Me.memMetaNotes)
        Me.pnlInspector.Controls.Add(Me.lblMetaMemoCaption)
        Me.pnlInspector.Controls.Add(Me.cmbQuickTagAdd)
        Me.pnlInspector.Controls.Add(Me.txtMetaTags)
        Me.pnlInspector.Controls.Add(Me.lblMetaSaveState)
        Me.pnlInspector.Controls.Add(Me.lblMetaTagsCaption)
        Me.pnlInspector.Controls.Add(Me.txtMetaPath)
        Me.pnlInspector.Controls.Add(Me.lblMetaPathCaption)
        Me.pnlInspector.Controls.Add(Me.lblMetaModified)
        Me.pnlInspector.Controls.Add(Me.lblMetaDateCaption)
        Me.pnlInspector.Controls.Add(Me.lblMetaSize)
        Me.pnlInspector.Controls.Add(Me.lblMetaSizeCaption)
        Me.pnlInspector.Controls.Add(Me.lblMetaDimensions)
        Me.pnlInspector.Controls.Add(Me.lblMetaDimCaption)
        Me.pnlInspector.Controls.Add(Me.lblMetaFormat)
        Me.pnlInspector.Controls.Add(Me.lblMetaFormatCaption)
        Me.pnlInspector.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlInspector.Location = New System.Drawing.Point(0, 58)
        Me.pnlInspector.Name = "pnlInspector"
        Me.pnlInspector.Size = New System.Drawing.Size(260, 276)
        Me.pnlInspector.TabIndex = 2
        '
        'lblMetaFormatCaption
        '
        Me.lblMetaFormatCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.lblMetaFormatCaption.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblMetaFormatCaption.Appearance.Options.UseFont = True
        Me.lblMetaFormatCaption.Appearance.Options.UseForeColor = True
        Me.lblMetaFormatCaption.Location = New System.Drawing.Point(10, 8)
        Me.lblMetaFormatCaption.Name = "lblMetaFormatCaption"
        Me.lblMetaFormatCaption.Size = New System.Drawing.Size(32, 15)
        Me.lblMetaFormatCaption.TabIndex = 0
        Me.lblMetaFormatCaption.Text = "形式:"
        '
        'lblMetaFormat
        '
        Me.lblMetaFormat.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblMetaFormat.Appearance.Options.UseFont = True
        Me.lblMetaFormat.Location = New System.Drawing.Point(44, 8)
        Me.lblMetaFormat.Name = "lblMetaFormat"
        Me.lblMetaFormat.Size = New System.Drawing.Size(52, 15)
        Me.lblMetaFormat.TabIndex = 1
        Me.lblMetaFormat.Text = "-"
        '
        'lblMetaDimCaption
        '
        Me.lblMetaDimCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.lblMetaDimCaption.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblMetaDimCaption.Appearance.Options.UseFont = True
        Me.lblMetaDimCaption.Appearance.Options.UseForeColor = True
        Me.lblMetaDimCaption.Location = New System.Drawing.Point(100, 8)
        Me.lblMetaDimCaption.Name = "lblMetaDimCaption"
        Me.lblMetaDimCaption.Size = New System.Drawing.Size(42, 15)
        Me.lblMetaDimCaption.TabIndex = 2
        Me.lblMetaDimCaption.Text = "解像度:"
        '
        'lblMetaDimensions
        '
        Me.lblMetaDimensions.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblMetaDimensions.Appearance.Options.UseFont = True
        Me.lblMetaDimensions.Location = New System.Drawing.Point(144, 8)
        Me.lblMetaDimensions.Name = "lblMetaDimensions"
        Me.lblMetaDimensions.Size = New System.Drawing.Size(106, 15)
        Me.lblMetaDimensions.TabIndex = 3
        Me.lblMetaDimensions.Text = "-"
        '
        'lblMetaSizeCaption
        '
        Me.lblMetaSizeCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.lblMetaSizeCaption.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblMetaSizeCaption.Appearance.Options.UseFont = True
        Me.lblMetaSizeCaption.Appearance.Options.UseForeColor = True
        Me.lblMetaSizeCaption.Location = New System.Drawing.Point(10, 27)
        Me.lblMetaSizeCaption.Name = "lblMetaSizeCaption"
        Me.lblMetaSizeCaption.Size = New System.Drawing.Size(32, 15)
        Me.lblMetaSizeCaption.TabIndex = 4
        Me.lblMetaSizeCaption.Text = "容量:"
        '
        'lblMetaSize
        '
        Me.lblMetaSize.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblMetaSize.Appearance.Options.UseFont = True
        Me.lblMetaSize.Location = New System.Drawing.Point(44, 27)
        Me.lblMetaSize.Name = "lblMetaSize"
        Me.lblMetaSize.Size = New System.Drawing.Size(54, 15)
        Me.lblMetaSize.TabIndex = 5
        Me.lblMetaSize.Text = "-"
        '
        'lblMetaDateCaption
        '
        Me.lblMetaDateCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.lblMetaDateCaption.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblMetaDateCaption.Appearance.Options.UseFont = True
        Me.lblMetaDateCaption.Appearance.Options.UseForeColor = True
        Me.lblMetaDateCaption.Location = New System.Drawing.Point(100, 27)
        Me.lblMetaDateCaption.Name = "lblMetaDateCaption"
        Me.lblMetaDateCaption.Size = New System.Drawing.Size(42, 15)
        Me.lblMetaDateCaption.TabIndex = 6
        Me.lblMetaDateCaption.Text = "更新日:"
        '
        'lblMetaModified
        '
        Me.lblMetaModified.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.lblMetaModified.Appearance.Options.UseFont = True
        Me.lblMetaModified.Location = New System.Drawing.Point(144, 27)
        Me.lblMetaModified.Name = "lblMetaModified"
        Me.lblMetaModified.Size = New System.Drawing.Size(106, 15)
        Me.lblMetaModified.TabIndex = 7
        Me.lblMetaModified.Text = "-"
        '
        'lblMetaPathCaption
        '
        Me.lblMetaPathCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.lblMetaPathCaption.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblMetaPathCaption.Appearance.Options.UseFont = True
        Me.lblMetaPathCaption.Appearance.Options.UseForeColor = True
        Me.lblMetaPathCaption.Location = New System.Drawing.Point(10, 48)
        Me.lblMetaPathCaption.Name = "lblMetaPathCaption"
        Me.lblMetaPathCaption.Size = New System.Drawing.Size(74, 15)
        Me.lblMetaPathCaption.TabIndex = 8
        Me.lblMetaPathCaption.Text = "ファイルパス:"
        '
        'txtMetaPath
        '
        Me.txtMetaPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMetaPath.Location = New System.Drawing.Point(10, 65)
        Me.txtMetaPath.Name = "txtMetaPath"
        Me.txtMetaPath.Properties.ReadOnly = True
        Me.txtMetaPath.Size = New System.Drawing.Size(240, 24)
        Me.txtMetaPath.TabIndex = 9
        '
        'lblMetaTagsCaption
        '
        Me.lblMetaTagsCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblMetaTagsCaption.Appearance.Options.UseFont = True
        Me.lblMetaTagsCaption.Location = New System.Drawing.Point(10, 97)
        Me.lblMetaTagsCaption.Name = "lblMetaTagsCaption"
        Me.lblMetaTagsCaption.Size = New System.Drawing.Size(128, 15)
        Me.lblMetaTagsCaption.TabIndex = 10
        Me.lblMetaTagsCaption.Text = "タグ（カンマ区切り）:"
        '
        'lblMetaSaveState
        '
        Me.lblMetaSaveState.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMetaSaveState.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.0!)
        Me.lblMetaSaveState.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lblMetaSaveState.Appearance.Options.UseFont = True
        Me.lblMetaSaveState.Appearance.Options.UseForeColor = True
        Me.lblMetaSaveState.Appearance.Options.UseTextOptions = True
        Me.lblMetaSaveState.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.lblMetaSaveState.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblMetaSaveState.Location = New System.Drawing.Point(140, 97)
        Me.lblMetaSaveState.Name = "lblMetaSaveState"
        Me.lblMetaSaveState.Size = New System.Drawing.Size(110, 15)
        Me.lblMetaSaveState.TabIndex = 11
        Me.lblMetaSaveState.Text = ""
        '
        'txtMetaTags
        '
        Me.txtMetaTags.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMetaTags.Enabled = False
        Me.txtMetaTags.Location = New System.Drawing.Point(10, 115)
        Me.txtMetaTags.Name = "txtMetaTags"
        Me.txtMetaTags.Properties.NullValuePrompt = "例: バナー, LP, 透過（自動保存）"
        Me.txtMetaTags.Size = New System.Drawing.Size(240, 24)
        Me.txtMetaTags.TabIndex = 12
        '
        'cmbQuickTagAdd
        '
        Me.cmbQuickTagAdd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbQuickTagAdd.Enabled = False
        Me.cmbQuickTagAdd.Location = New System.Drawing.Point(10, 144)
        Me.cmbQuickTagAdd.Name = "cmbQuickTagAdd"
        Me.cmbQuickTagAdd.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbQuickTagAdd.Properties.Items.AddRange(New Object() {"既存タグから追加..."})
        Me.cmbQuickTagAdd.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbQuickTagAdd.SelectedIndex = 0
        Me.cmbQuickTagAdd.Size = New System.Drawing.Size(240, 24)
        Me.cmbQuickTagAdd.TabIndex = 13
        '
        'lblMetaMemoCaption
        '
        Me.lblMetaMemoCaption.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblMetaMemoCaption.Appearance.Options.UseFont = True
        Me.lblMetaMemoCaption.Location = New System.Drawing.Point(10, 176)
        Me.lblMetaMemoCaption.Name = "lblMetaMemoCaption"
        Me.lblMetaMemoCaption.Size = New System.Drawing.Size(172, 15)
        Me.lblMetaMemoCaption.TabIndex = 14
        Me.lblMetaMemoCaption.Text = "メモ（用途・出所・自動保存）:"
        '
        'memMetaNotes
        '
        Me.memMetaNotes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.memMetaNotes.Enabled = False
        Me.memMetaNotes.Location = New System.Drawing.Point(10, 194)
        Me.memMetaNotes.Name = "memMetaNotes"
        Me.memMetaNotes.Properties.NullValuePrompt = "例: トップページヒーロー用 / 商用利用可素材"
        Me.memMetaNotes.Size = New System.Drawing.Size(240, 72)
        Me.memMetaNotes.TabIndex = 15
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1020, 730)
        Me.Controls.Add(Me.splOuter)
        Me.Controls.Add(Me.pnlFilterBar)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(900, 640)
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "WebP・AVIF・SVG対応 Web画像管理ビューワー by WELDALIA"
        CType(Me.barManagerMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.riMainProgress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pmAsset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pmTree, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.svgTreeIcons, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlFilterBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFilterBar.ResumeLayout(False)
        Me.pnlFilterBar.PerformLayout()
        CType(Me.txtSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbFormatFilter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSizeFilter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkFavoritesOnly.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTagFilter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSortField.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.splOuter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splOuter.ResumeLayout(False)
        CType(Me.treFolders, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.splInner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splInner.ResumeLayout(False)
        CType(Me.pnlCenterTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCenterTop.ResumeLayout(False)
        Me.pnlCenterTop.PerformLayout()
        CType(Me.trkThumbSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkThumbSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlGridHost, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGridHost.ResumeLayout(False)
        CType(Me.grdAssets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.wevAssets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlEmptyOverlay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlEmptyOverlay.ResumeLayout(False)
        CType(Me.splRightVertical, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splRightVertical.ResumeLayout(False)
        CType(Me.picPreview.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlInspectorHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlInspectorHeader.ResumeLayout(False)
        Me.pnlInspector.ResumeLayout(False)
        Me.pnlInspector.PerformLayout()
        CType(Me.txtMetaPath.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMetaTags.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbQuickTagAdd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.memMetaNotes.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
