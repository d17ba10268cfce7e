Partial Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents barManagerMain As DevExpress.XtraBars.BarManager
    Friend WithEvents barMainMenu As DevExpress.XtraBars.Bar
    Friend WithEvents barMainToolbar As DevExpress.XtraBars.Bar
    Friend WithEvents barStatus As DevExpress.XtraBars.Bar
    Friend WithEvents barTreeHeader As DevExpress.XtraBars.Bar
    Friend WithEvents barPreviewHeader As DevExpress.XtraBars.Bar
    Friend WithEvents barInspectorActions As DevExpress.XtraBars.Bar
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents sbdcTreeHeader As DevExpress.XtraBars.StandaloneBarDockControl
    Friend WithEvents sbdcPreviewHeader As DevExpress.XtraBars.StandaloneBarDockControl
    Friend WithEvents sbdcInspectorActions As DevExpress.XtraBars.StandaloneBarDockControl
    Friend WithEvents bsiMenuFile As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bsiMenuEdit As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bsiMenuView As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bsiMenuTools As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bsiMenuHelp As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbiToggleLibraryPane As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiMenuToggleLibraryPane As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiImportFiles As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAddLibrary As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiBatchRename As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiUndoRename As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiExportWebp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiRefresh As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiSettings As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiToolbarManual As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiOpenActiveFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiExit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiViewBgChecker As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiViewBgWhite As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiViewBgDark As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiViewZoomFit As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiViewZoomActual As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiResetFilters As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiOpenOnlineManual As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiCheckLatestVersion As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiOpenDalrilinSite As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAbout As DevExpress.XtraBars.BarButtonItem
End Class
