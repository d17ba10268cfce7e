Partial Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents bbiToolbarCheckLatest As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bsiStatusText As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents beiMainProgress As DevExpress.XtraBars.BarEditItem
    Friend WithEvents riMainProgress As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Friend WithEvents bbiCancelMain As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bsiActiveFolderPath As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bbiDalrilinCredit As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bsiTreeAdd As DevExpress.XtraBars.BarSubItem
    Friend WithEvents bbiTreeAddLibrary As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTreeAddSubFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTreeMiniRename As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTreeMiniDelete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bsiPreviewTitle As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents bbiPrevBgChecker As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiPrevBgWhite As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiPrevBgDark As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiPrevZoomFit As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiPrevZoomActual As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiInspectorFavorite As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents bbiInspectorCopyPath As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiInspectorCopyImgTag As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents pmAsset As DevExpress.XtraBars.PopupMenu
    Friend WithEvents bbiAssetOpenDefault As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAssetOpenExplorer As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAssetCopyPath As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAssetCopyImgTag As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAssetCopyImage As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAssetExportWebp As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAssetBatchRename As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAssetEditTags As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAssetToggleFavorite As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiAssetDelete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents pmTree As DevExpress.XtraBars.PopupMenu
    Friend WithEvents bbiTreeNewFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTreeRenameFolder As DevExpress.XtraBars.BarButtonItem

End Class
