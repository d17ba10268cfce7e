' Holds the state of the main window of an asset library: service references, the list of items
' loaded for a folder, the list the view shows, cancellation sources, thumbnail bookkeeping and
' the designer controls for the empty-state overlay, preview and inspector. Items of a folder go
' into a full list and a separate bindable list, so the view can show part of them. Folder loads,
' preview loads and long operations each have their own cancellation source. Thumbnail work
' spreads across threads and reports back through a concurrent queue.
Imports System.Collections.Concurrent
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Threading
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports WebAssetVault.Models
Imports WebAssetVault.Services
Imports Newtonsoft.Json.Linq

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits XtraForm

    ''' <summary>
    ''' Custom data-format names; each is distinct, so a tree-folder payload and an asset-paths
    ''' payload cannot be confused by format name.
    ''' </summary>
    Private Const InternalTreeFolderFormat As String = "WebAssetVault.TreeFolderPath"
    Private Const InternalAssetPathsFormat As String = "WebAssetVault.AssetFilePaths"
    Private Const MaxLeftPaneLogicalWidth As Integer = 200

    Private ReadOnly _storage As LibraryStorageService
    Private ReadOnly _scanner As AssetScannerService
    Private ReadOnly _thumbnailService As IThumbnailService
    Private ReadOnly _transferService As FileTransferService
    Private ReadOnly _renameService As BatchRenameService
    ''' <summary>
    ''' Full set of items for the active folder; the displayed list below can hold fewer of them.
    ''' </summary>
    Private _allFolderItems As New List(Of AssetItem)
    ''' <summary>
    ''' BindingList raises list-changed notifications, so controls bound to it refresh when items
    ''' are added or removed.
    ''' </summary>
    Private _displayedItems As New BindingList(Of AssetItem)
    Private _activeTreeNode As FolderTreeNode
    Private _currentSelectedAsset As AssetItem
    ''' <summary>
    ''' Three separate sources, so cancelling a folder load leaves a running preview load or
    ''' operation untouched, and the reverse.
    ''' </summary>
    Private _folderLoadCts As CancellationTokenSource
    Private _previewLoadCts As CancellationTokenSource
    Private _operationCts As CancellationTokenSource
    Private _isOperationBusy As Boolean
    Private _closeAfterOperation As Boolean
    Private _internalAssetDropHandled As Boolean
    ''' <summary>
    ''' 3000 ms, that is three seconds.
    ''' </summary>
    Private Const LibraryRootProbeTimeoutMs As Integer = 3000
    ''' <summary>
    ''' Ordinal case-insensitive keys: "C:\Lib" and "c:\LIB" resolve to the same probe entry.
    ''' </summary>
    Private ReadOnly _libraryRootProbes As New Dictionary(Of String, LibraryRootProbe)(StringComparer.OrdinalIgnoreCase)
    Private _isSuppressingInspectorEvents As Boolean
    Private _isSuppressingFilterEvents As Boolean
    Private _isSyncingLibraryCollapse As Boolean
    Private _isInitializing As Boolean
    Private _previewBgMode As PreviewBackgroundMode
    Private _currentRawPreviewBitmap As Bitmap
    Private _currentCompositedPreviewBitmap As Bitmap
    Private _isPreviewActualSize As Boolean
    Private _isEmptyOverlayClickable As Boolean
    Private _isEmptyOverlayHovered As Boolean
    ''' <summary>
    ''' ConcurrentQueue lets worker threads enqueue items while the UI thread dequeues them, with no
    ''' extra lock for the queue itself.
    ''' </summary>
    Private ReadOnly _dirtyThumbItems As New ConcurrentQueue(Of AssetItem)
    ''' <summary>
    ''' Bounds how many thumbnail loads of a folder run at once; the lock is shared by the workers
    ''' and the UI flush.
    ''' </summary>
    Private ReadOnly _thumbnailConcurrencyGate As New SemaphoreSlim(Environment.ProcessorCount, Environment.ProcessorCount)
    ''' <summary>
    ''' Private, read-only object used only as a lock target, so outside code cannot take the same
    ''' lock.
    ''' </summary>
    Private ReadOnly _thumbnailUiFlushLock As New Object()
    ''' <summary>Thumbnail passes still running; only the last one to end stops the flush timer.</summary>
    Private _runningThumbnailPasses As Integer
    ''' <summary>
    ''' Placeholder bitmaps are single instances reused for every item in the matching state.
    ''' </summary>
    Private _sharedLoadingPlaceholder As Bitmap
    Private _sharedErrorPlaceholder As Bitmap
    Private _assetDragStartPoint As Point
    Private _assetDragCandidate As Boolean
    ''' <summary>
    ''' Row handle kept from mouse-down; per its name, applied as a single selection later.
    ''' </summary>
    Private _pendingSingleSelectRowHandle As Integer
    Private _clickRowHandle As Integer
    Private _clickModifiers As Keys
    ''' <summary>
    ''' Array of row handles, so the selection before a click can be compared with the selection
    ''' after it.
    ''' </summary>
    Private _clickSelectionBefore As Integer()
    Private _treeDragStartPoint As Point
    Private _treeDragNode As TreeListNode

    ''' <summary>
    ''' Designer container; components added to it are disposed together with it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets methods with Handles clauses bind to these controls' events; Friend gives
    ''' them assembly-wide access.
    ''' </summary>
    Friend WithEvents pnlEmptyOverlay As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblEmptyIcon As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblEmptyTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblEmptyActionHint As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblEmptySubtitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents splRightVertical As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents picPreview As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents pnlInspectorHeader As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblMetaFileName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlInspector As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents lblMetaFormatCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMetaFormat As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMetaDimCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMetaDimensions As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMetaSizeCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMetaSize As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMetaDateCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMetaModified As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMetaPathCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtMetaPath As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblMetaTagsCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblMetaSaveState As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtMetaTags As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cmbQuickTagAdd As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblMetaMemoCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents memMetaNotes As DevExpress.XtraEditors.MemoEdit

End Class
