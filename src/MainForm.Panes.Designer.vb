Partial Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents bbiTreeDeleteFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTreeOpenExplorer As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTreeCopyPath As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTreeRemoveLibrary As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTreeChangeInbox As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiTreeRefresh As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents svgTreeIcons As DevExpress.Utils.SvgImageCollection
    Friend WithEvents tmrSearchDebounce As Timer
    Friend WithEvents tmrTagSave As Timer
    Friend WithEvents tmrMemoSave As Timer
    Friend WithEvents tmrThumbUiFlush As Timer
    Friend WithEvents pnlFilterBar As DevExpress.XtraEditors.PanelControl
    Friend WithEvents txtSearch As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnClearSearch As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmbFormatFilter As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmbSizeFilter As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents chkFavoritesOnly As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cmbTagFilter As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cmbSortField As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents splOuter As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents treFolders As DevExpress.XtraTreeList.TreeList
    Friend WithEvents colFolderName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents splInner As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents pnlCenterTop As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblItemStats As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblThumbSizeCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents trkThumbSize As DevExpress.XtraEditors.TrackBarControl
    Friend WithEvents lblThumbSizeValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlGridHost As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grdAssets As DevExpress.XtraGrid.GridControl
    Friend WithEvents wevAssets As DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView
    Friend WithEvents colAssetThumb As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colAssetTitle As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colAssetDesc As DevExpress.XtraGrid.Columns.GridColumn
End Class
