<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BatchRenameForm
    Inherits DevExpress.XtraEditors.XtraForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.barManagerRename = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.pmPreview = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.bbiPreviewCopyOldName = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiPreviewCopyNewName = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiPreviewCopyPath = New DevExpress.XtraBars.BarButtonItem()
        Me.bbiPreviewOpenExplorer = New DevExpress.XtraBars.BarButtonItem()
        Me.pnlHeader = New DevExpress.XtraEditors.PanelControl()
        Me.lblHeaderTitle = New DevExpress.XtraEditors.LabelControl()
        Me.lblHeaderSubtitle = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBottom = New DevExpress.XtraEditors.PanelControl()
        Me.prgRename = New DevExpress.XtraEditors.ProgressBarControl()
        Me.lblProgressStatus = New DevExpress.XtraEditors.LabelControl()
        Me.btnCancelWork = New DevExpress.XtraEditors.SimpleButton()
        Me.btnUndoLast = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExecuteRename = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.splMain = New DevExpress.XtraEditors.SplitContainerControl()
        Me.pnlSettingsScroll = New DevExpress.XtraEditors.XtraScrollableControl()
        Me.grpReplace = New DevExpress.XtraEditors.GroupControl()
        Me.lblSearch = New DevExpress.XtraEditors.LabelControl()
        Me.txtSearch = New DevExpress.XtraEditors.TextEdit()
        Me.lblReplace = New DevExpress.XtraEditors.LabelControl()
        Me.txtReplace = New DevExpress.XtraEditors.TextEdit()
        Me.chkIgnoreCase = New DevExpress.XtraEditors.CheckEdit()
        Me.grpSeo = New DevExpress.XtraEditors.GroupControl()
        Me.btnApplySeoPreset = New DevExpress.XtraEditors.SimpleButton()
        Me.chkSpaceToHyphen = New DevExpress.XtraEditors.CheckEdit()
        Me.chkCollapseHyphens = New DevExpress.XtraEditors.CheckEdit()
        Me.chkToLowerCase = New DevExpress.XtraEditors.CheckEdit()
        Me.chkNormalizeFullWidth = New DevExpress.XtraEditors.CheckEdit()
        Me.grpAffix = New DevExpress.XtraEditors.GroupControl()
        Me.lblPrefix = New DevExpress.XtraEditors.LabelControl()
        Me.txtPrefix = New DevExpress.XtraEditors.TextEdit()
        Me.lblSuffix = New DevExpress.XtraEditors.LabelControl()
        Me.txtSuffix = New DevExpress.XtraEditors.TextEdit()
        Me.grpSequence = New DevExpress.XtraEditors.GroupControl()
        Me.chkEnableSequence = New DevExpress.XtraEditors.CheckEdit()
        Me.lblSeqPosition = New DevExpress.XtraEditors.LabelControl()
        Me.cmbSequencePosition = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblStartNumber = New DevExpress.XtraEditors.LabelControl()
        Me.spnStartNumber = New DevExpress.XtraEditors.SpinEdit()
        Me.lblZeroPad = New DevExpress.XtraEditors.LabelControl()
        Me.spnZeroPadDigits = New DevExpress.XtraEditors.SpinEdit()
        Me.lblSeparator = New DevExpress.XtraEditors.LabelControl()
        Me.txtSequenceSeparator = New DevExpress.XtraEditors.TextEdit()
        Me.lblSortOrder = New DevExpress.XtraEditors.LabelControl()
        Me.cmbSortOrder = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.grpSafety = New DevExpress.XtraEditors.GroupControl()
        Me.chkAutoResolveConflicts = New DevExpress.XtraEditors.CheckEdit()
        Me.btnResetRules = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlPreviewTop = New DevExpress.XtraEditors.PanelControl()
        Me.lblPreviewSummary = New DevExpress.XtraEditors.LabelControl()
        Me.grdPreview = New DevExpress.XtraGrid.GridControl()
        Me.gvPreview = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colOrder = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colOriginalName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colNewName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colStatus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colMessage = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.barManagerRename, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pmPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        CType(Me.prgRename.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splMain.SuspendLayout()
        Me.pnlSettingsScroll.SuspendLayout()
        CType(Me.grpReplace, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpReplace.SuspendLayout()
        CType(Me.txtSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtReplace.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkIgnoreCase.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpSeo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSeo.SuspendLayout()
        CType(Me.chkSpaceToHyphen.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkCollapseHyphens.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkToLowerCase.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkNormalizeFullWidth.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpAffix, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAffix.SuspendLayout()
        CType(Me.txtPrefix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSuffix.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpSequence, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSequence.SuspendLayout()
        CType(Me.chkEnableSequence.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSequencePosition.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnStartNumber.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnZeroPadDigits.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSequenceSeparator.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbSortOrder.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpSafety, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSafety.SuspendLayout()
        CType(Me.chkAutoResolveConflicts.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlPreviewTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPreviewTop.SuspendLayout()
        CType(Me.grdPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'barManagerRename
        '
        Me.barManagerRename.AllowCustomization = False
        Me.barManagerRename.AllowQuickCustomization = False
        Me.barManagerRename.DockControls.Add(Me.barDockControlTop)
        Me.barManagerRename.DockControls.Add(Me.barDockControlBottom)
        Me.barManagerRename.DockControls.Add(Me.barDockControlLeft)
        Me.barManagerRename.DockControls.Add(Me.barDockControlRight)
        Me.barManagerRename.Form = Me
        Me.barManagerRename.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.bbiPreviewCopyOldName, Me.bbiPreviewCopyNewName, Me.bbiPreviewCopyPath, Me.bbiPreviewOpenExplorer})
        Me.barManagerRename.MaxItemId = 10
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.barManagerRename
        Me.barDockControlTop.Size = New System.Drawing.Size(1060, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 680)
        Me.barDockControlBottom.Manager = Me.barManagerRename
        Me.barDockControlBottom.Size = New System.Drawing.Size(1060, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.barManagerRename
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 680)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1060, 0)
        Me.barDockControlRight.Manager = Me.barManagerRename
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 680)
        '
        'bbiPreviewCopyOldName
        '
        Me.bbiPreviewCopyOldName.Caption = "変更前ファイル名をコピー"
        Me.bbiPreviewCopyOldName.Id = 1
        Me.bbiPreviewCopyOldName.Name = "bbiPreviewCopyOldName"
        '
        'bbiPreviewCopyNewName
        '
        Me.bbiPreviewCopyNewName.Caption = "変更後ファイル名をコピー"
        Me.bbiPreviewCopyNewName.Id = 2
        Me.bbiPreviewCopyNewName.Name = "bbiPreviewCopyNewName"
        '
        'bbiPreviewCopyPath
        '
        Me.bbiPreviewCopyPath.Caption = "ファイルパスをコピー"
        Me.bbiPreviewCopyPath.Id = 3
        Me.bbiPreviewCopyPath.Name = "bbiPreviewCopyPath"
        '
        'bbiPreviewOpenExplorer
        '
        Me.bbiPreviewOpenExplorer.Caption = "エクスプローラーで場所を開く"
        Me.bbiPreviewOpenExplorer.Id = 4
        Me.bbiPreviewOpenExplorer.Name = "bbiPreviewOpenExplorer"
        '
        'pmPreview
        '
        Me.pmPreview.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbiPreviewCopyOldName), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiPreviewCopyNewName), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiPreviewCopyPath), New DevExpress.XtraBars.LinkPersistInfo(Me.bbiPreviewOpenExplorer, True)})
        Me.pmPreview.Manager = Me.barManagerRename
        Me.pmPreview.Name = "pmPreview"
        '
        'pnlHeader
        '
        Me.pnlHeader.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.pnlHeader.Appearance.Options.UseBackColor = True
        Me.pnlHeader.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlHeader.Controls.Add(Me.lblHeaderSubtitle)
        Me.pnlHeader.Controls.Add(Me.lblHeaderTitle)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1060, 58)
        Me.pnlHeader.TabIndex = 0
        '
        'lblHeaderTitle
        '
        Me.lblHeaderTitle.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblHeaderTitle.Appearance.ForeColor = System.Drawing.Color.White
        Me.lblHeaderTitle.Appearance.Options.UseFont = True
        Me.lblHeaderTitle.Appearance.Options.UseForeColor = True
        Me.lblHeaderTitle.Location = New System.Drawing.Point(16, 10)
        Me.lblHeaderTitle.Name = "lblHeaderTitle"
        Me.lblHeaderTitle.Size = New System.Drawing.Size(440, 21)
        Me.lblHeaderTitle.TabIndex = 0
        Me.lblHeaderTitle.Text = "一括リネーム（リアルタイムプレビュー・元に戻せる）"
        '
        'lblHeaderSubtitle
        '
        Me.lblHeaderSubtitle.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblHeaderSubtitle.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.lblHeaderSubtitle.Appearance.Options.UseFont = True
        Me.lblHeaderSubtitle.Appearance.Options.UseForeColor = True
        Me.lblHeaderSubtitle.Location = New System.Drawing.Point(18, 34)
        Me.lblHeaderSubtitle.Name = "lblHeaderSubtitle"
        Me.lblHeaderSubtitle.Size = New System.Drawing.Size(620, 15)
        Me.lblHeaderSubtitle.TabIndex = 1
        Me.lblHeaderSubtitle.Text = "検索置換・SEO正規化・前後追記・連番付与を組み合わせて安全に一括変更できます（お気に入り・タグも自動追従）"
        '
        'pnlBottom
        '
        Me.pnlBottom.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBottom.Controls.Add(Me.btnClose)
        Me.pnlBottom.Controls.Add(Me.btnExecuteRename)
        Me.pnlBottom.Controls.Add(Me.btnUndoLast)
        Me.pnlBottom.Controls.Add(Me.btnCancelWork)
        Me.pnlBottom.Controls.Add(Me.lblProgressStatus)
        Me.pnlBottom.Controls.Add(Me.prgRename)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 616)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(1060, 64)
        Me.pnlBottom.TabIndex = 2
        '
        'prgRename
        '
        Me.prgRename.Location = New System.Drawing.Point(16, 12)
        Me.prgRename.Name = "prgRename"
        Me.prgRename.Properties.ShowTitle = True
        Me.prgRename.Size = New System.Drawing.Size(220, 18)
        Me.prgRename.TabIndex = 0
        '
        'lblProgressStatus
        '
        Me.lblProgressStatus.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblProgressStatus.Appearance.Options.UseForeColor = True
        Me.lblProgressStatus.Location = New System.Drawing.Point(16, 40)
        Me.lblProgressStatus.Name = "lblProgressStatus"
        Me.lblProgressStatus.Size = New System.Drawing.Size(340, 16)
        Me.lblProgressStatus.TabIndex = 1
        Me.lblProgressStatus.Text = "ルールを変更すると右側のプレビューが即時更新されます"
        '
        'btnCancelWork
        '
        Me.btnCancelWork.Enabled = False
        Me.btnCancelWork.Location = New System.Drawing.Point(244, 8)
        Me.btnCancelWork.Name = "btnCancelWork"
        Me.btnCancelWork.Size = New System.Drawing.Size(116, 26)
        Me.btnCancelWork.TabIndex = 2
        Me.btnCancelWork.Text = "キャンセル"
        '
        'btnUndoLast
        '
        Me.btnUndoLast.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUndoLast.Enabled = False
        Me.btnUndoLast.Location = New System.Drawing.Point(492, 16)
        Me.btnUndoLast.Name = "btnUndoLast"
        Me.btnUndoLast.Size = New System.Drawing.Size(254, 32)
        Me.btnUndoLast.TabIndex = 3
        Me.btnUndoLast.Text = "直前のリネームを元に戻す"
        '
        'btnExecuteRename
        '
        Me.btnExecuteRename.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExecuteRename.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.btnExecuteRename.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnExecuteRename.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnExecuteRename.Appearance.Options.UseBackColor = True
        Me.btnExecuteRename.Appearance.Options.UseFont = True
        Me.btnExecuteRename.Appearance.Options.UseForeColor = True
        Me.btnExecuteRename.AppearanceDisabled.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.btnExecuteRename.AppearanceDisabled.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnExecuteRename.AppearanceDisabled.Options.UseBackColor = True
        Me.btnExecuteRename.AppearanceDisabled.Options.UseForeColor = True
        Me.btnExecuteRename.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnExecuteRename.Location = New System.Drawing.Point(756, 16)
        Me.btnExecuteRename.Name = "btnExecuteRename"
        Me.btnExecuteRename.Size = New System.Drawing.Size(188, 32)
        Me.btnExecuteRename.TabIndex = 4
        Me.btnExecuteRename.Text = "一括リネームを実行"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(954, 16)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 32)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "閉じる"
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splMain.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel1
        Me.splMain.Location = New System.Drawing.Point(0, 58)
        Me.splMain.Name = "splMain"
        '
        'splMain.Panel1
        '
        Me.splMain.Panel1.Controls.Add(Me.pnlSettingsScroll)
        Me.splMain.Panel1.MinSize = 360
        Me.splMain.Panel1.Text = "設定"
        '
        'splMain.Panel2
        '
        Me.splMain.Panel2.Controls.Add(Me.grdPreview)
        Me.splMain.Panel2.Controls.Add(Me.pnlPreviewTop)
        Me.splMain.Panel2.MinSize = 460
        Me.splMain.Panel2.Text = "プレビュー"
        Me.splMain.Size = New System.Drawing.Size(1060, 564)
        Me.splMain.SplitterPosition = 404
        Me.splMain.TabIndex = 1
        '
        'pnlSettingsScroll
        '
        Me.pnlSettingsScroll.AutoScroll = True
        Me.pnlSettingsScroll.Controls.Add(Me.grpSafety)
        Me.pnlSettingsScroll.Controls.Add(Me.grpSequence)
        Me.pnlSettingsScroll.Controls.Add(Me.grpAffix)
        Me.pnlSettingsScroll.Controls.Add(Me.grpSeo)
        Me.pnlSettingsScroll.Controls.Add(Me.grpReplace)
        Me.pnlSettingsScroll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSettingsScroll.Location = New System.Drawing.Point(0, 0)
        Me.pnlSettingsScroll.Name = "pnlSettingsScroll"
        Me.pnlSettingsScroll.Padding = New System.Windows.Forms.Padding(10)
        Me.pnlSettingsScroll.Size = New System.Drawing.Size(404, 564)
        Me.pnlSettingsScroll.TabIndex = 0
        '
        'grpReplace
        '
        Me.grpReplace.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpReplace.AppearanceCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.grpReplace.AppearanceCaption.Options.UseFont = True
        Me.grpReplace.AppearanceCaption.Options.UseForeColor = True
        Me.grpReplace.Controls.Add(Me.chkIgnoreCase)
        Me.grpReplace.Controls.Add(Me.txtReplace)
        Me.grpReplace.Controls.Add(Me.lblReplace)
        Me.grpReplace.Controls.Add(Me.txtSearch)
        Me.grpReplace.Controls.Add(Me.lblSearch)
        Me.grpReplace.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpReplace.Location = New System.Drawing.Point(10, 10)
        Me.grpReplace.Name = "grpReplace"
        Me.grpReplace.Size = New System.Drawing.Size(368, 118)
        Me.grpReplace.TabIndex = 0
        Me.grpReplace.Text = "1. 文字列の検索＆一括置換"
        '
        'lblSearch
        '
        Me.lblSearch.Location = New System.Drawing.Point(12, 32)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(65, 16)
        Me.lblSearch.TabIndex = 0
        Me.lblSearch.Text = "検索文字列:"
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Location = New System.Drawing.Point(92, 29)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Properties.NullValuePrompt = "例: IMG_ / スクリーンショット"
        Me.txtSearch.Size = New System.Drawing.Size(262, 22)
        Me.txtSearch.TabIndex = 1
        '
        'lblReplace
        '
        Me.lblReplace.Location = New System.Drawing.Point(12, 60)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.Size = New System.Drawing.Size(65, 16)
        Me.lblReplace.TabIndex = 2
        Me.lblReplace.Text = "置換文字列:"
        '
        'txtReplace
        '
        Me.txtReplace.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReplace.Location = New System.Drawing.Point(92, 57)
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.Properties.NullValuePrompt = "空欄にすると検索文字を削除"
        Me.txtReplace.Size = New System.Drawing.Size(262, 22)
        Me.txtReplace.TabIndex = 3
        '
        'chkIgnoreCase
        '
        Me.chkIgnoreCase.EditValue = True
        Me.chkIgnoreCase.Location = New System.Drawing.Point(92, 86)
        Me.chkIgnoreCase.Name = "chkIgnoreCase"
        Me.chkIgnoreCase.Properties.Caption = "大文字・小文字を区別しない"
        Me.chkIgnoreCase.Size = New System.Drawing.Size(220, 20)
        Me.chkIgnoreCase.TabIndex = 4
        '
        'grpSeo
        '
        Me.grpSeo.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpSeo.AppearanceCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.grpSeo.AppearanceCaption.Options.UseFont = True
        Me.grpSeo.AppearanceCaption.Options.UseForeColor = True
        Me.grpSeo.Controls.Add(Me.chkNormalizeFullWidth)
        Me.grpSeo.Controls.Add(Me.chkToLowerCase)
        Me.grpSeo.Controls.Add(Me.chkCollapseHyphens)
        Me.grpSeo.Controls.Add(Me.chkSpaceToHyphen)
        Me.grpSeo.Controls.Add(Me.btnApplySeoPreset)
        Me.grpSeo.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSeo.Location = New System.Drawing.Point(10, 128)
        Me.grpSeo.Name = "grpSeo"
        Me.grpSeo.Size = New System.Drawing.Size(368, 152)
        Me.grpSeo.TabIndex = 1
        Me.grpSeo.Text = "2. SEO向けファイル名正規化プリセット"
        '
        'btnApplySeoPreset
        '
        Me.btnApplySeoPreset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplySeoPreset.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.btnApplySeoPreset.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnApplySeoPreset.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnApplySeoPreset.Appearance.Options.UseBackColor = True
        Me.btnApplySeoPreset.Appearance.Options.UseFont = True
        Me.btnApplySeoPreset.Appearance.Options.UseForeColor = True
        Me.btnApplySeoPreset.AppearanceDisabled.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.btnApplySeoPreset.AppearanceDisabled.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnApplySeoPreset.AppearanceDisabled.Options.UseBackColor = True
        Me.btnApplySeoPreset.AppearanceDisabled.Options.UseForeColor = True
        Me.btnApplySeoPreset.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnApplySeoPreset.Location = New System.Drawing.Point(12, 28)
        Me.btnApplySeoPreset.Name = "btnApplySeoPreset"
        Me.btnApplySeoPreset.Size = New System.Drawing.Size(342, 28)
        Me.btnApplySeoPreset.TabIndex = 0
        Me.btnApplySeoPreset.Text = "SEO推奨ルールを一括適用（ハイフン化＋小文字統一）"
        '
        'chkSpaceToHyphen
        '
        Me.chkSpaceToHyphen.Location = New System.Drawing.Point(12, 60)
        Me.chkSpaceToHyphen.Name = "chkSpaceToHyphen"
        Me.chkSpaceToHyphen.Properties.Caption = "スペース・全角空白・アンダースコアをハイフン(-)へ変換"
        Me.chkSpaceToHyphen.Size = New System.Drawing.Size(324, 20)
        Me.chkSpaceToHyphen.TabIndex = 1
        '
        'chkCollapseHyphens
        '
        Me.chkCollapseHyphens.Location = New System.Drawing.Point(12, 82)
        Me.chkCollapseHyphens.Name = "chkCollapseHyphens"
        Me.chkCollapseHyphens.Properties.Caption = "連続ハイフン(--)を圧縮し先頭末尾のハイフンを除去"
        Me.chkCollapseHyphens.Size = New System.Drawing.Size(324, 20)
        Me.chkCollapseHyphens.TabIndex = 2
        '
        'chkToLowerCase
        '
        Me.chkToLowerCase.Location = New System.Drawing.Point(12, 104)
        Me.chkToLowerCase.Name = "chkToLowerCase"
        Me.chkToLowerCase.Properties.Caption = "すべて小文字へ統一（拡張子含む）"
        Me.chkToLowerCase.Size = New System.Drawing.Size(324, 20)
        Me.chkToLowerCase.TabIndex = 3
        '
        'chkNormalizeFullWidth
        '
        Me.chkNormalizeFullWidth.Location = New System.Drawing.Point(12, 126)
        Me.chkNormalizeFullWidth.Name = "chkNormalizeFullWidth"
        Me.chkNormalizeFullWidth.Properties.Caption = "全角英数字を半角へ正規化"
        Me.chkNormalizeFullWidth.Size = New System.Drawing.Size(324, 20)
        Me.chkNormalizeFullWidth.TabIndex = 4
        '
        'grpAffix
        '
        Me.grpAffix.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpAffix.AppearanceCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.grpAffix.AppearanceCaption.Options.UseFont = True
        Me.grpAffix.AppearanceCaption.Options.UseForeColor = True
        Me.grpAffix.Controls.Add(Me.txtSuffix)
        Me.grpAffix.Controls.Add(Me.lblSuffix)
        Me.grpAffix.Controls.Add(Me.txtPrefix)
        Me.grpAffix.Controls.Add(Me.lblPrefix)
        Me.grpAffix.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpAffix.Location = New System.Drawing.Point(10, 280)
        Me.grpAffix.Name = "grpAffix"
        Me.grpAffix.Size = New System.Drawing.Size(368, 92)
        Me.grpAffix.TabIndex = 2
        Me.grpAffix.Text = "3. 先頭・末尾への文字追記"
        '
        'lblPrefix
        '
        Me.lblPrefix.Location = New System.Drawing.Point(12, 32)
        Me.lblPrefix.Name = "lblPrefix"
        Me.lblPrefix.Size = New System.Drawing.Size(78, 16)
        Me.lblPrefix.TabIndex = 0
        Me.lblPrefix.Text = "先頭(プレフィックス):"
        '
        'txtPrefix
        '
        Me.txtPrefix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrefix.Location = New System.Drawing.Point(130, 29)
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Properties.NullValuePrompt = "例: hero- / lp2026_"
        Me.txtPrefix.Size = New System.Drawing.Size(224, 22)
        Me.txtPrefix.TabIndex = 1
        '
        'lblSuffix
        '
        Me.lblSuffix.Location = New System.Drawing.Point(12, 60)
        Me.lblSuffix.Name = "lblSuffix"
        Me.lblSuffix.Size = New System.Drawing.Size(78, 16)
        Me.lblSuffix.TabIndex = 2
        Me.lblSuffix.Text = "末尾(サフィックス):"
        '
        'txtSuffix
        '
        Me.txtSuffix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSuffix.Location = New System.Drawing.Point(130, 57)
        Me.txtSuffix.Name = "txtSuffix"
        Me.txtSuffix.Properties.NullValuePrompt = "例: -sp / _thumb（拡張子直前）"
        Me.txtSuffix.Size = New System.Drawing.Size(224, 22)
        Me.txtSuffix.TabIndex = 3
        '
        'grpSequence
        '
        Me.grpSequence.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpSequence.AppearanceCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.grpSequence.AppearanceCaption.Options.UseFont = True
        Me.grpSequence.AppearanceCaption.Options.UseForeColor = True
        Me.grpSequence.Controls.Add(Me.cmbSortOrder)
        Me.grpSequence.Controls.Add(Me.lblSortOrder)
        Me.grpSequence.Controls.Add(Me.txtSequenceSeparator)
        Me.grpSequence.Controls.Add(Me.lblSeparator)
        Me.grpSequence.Controls.Add(Me.spnZeroPadDigits)
        Me.grpSequence.Controls.Add(Me.lblZeroPad)
        Me.grpSequence.Controls.Add(Me.spnStartNumber)
        Me.grpSequence.Controls.Add(Me.lblStartNumber)
        Me.grpSequence.Controls.Add(Me.cmbSequencePosition)
        Me.grpSequence.Controls.Add(Me.lblSeqPosition)
        Me.grpSequence.Controls.Add(Me.chkEnableSequence)
        Me.grpSequence.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSequence.Location = New System.Drawing.Point(10, 372)
        Me.grpSequence.Name = "grpSequence"
        Me.grpSequence.Size = New System.Drawing.Size(368, 174)
        Me.grpSequence.TabIndex = 3
        Me.grpSequence.Text = "4. 連番付与"
        '
        'chkEnableSequence
        '
        Me.chkEnableSequence.Location = New System.Drawing.Point(12, 28)
        Me.chkEnableSequence.Name = "chkEnableSequence"
        Me.chkEnableSequence.Properties.Caption = "連番を付与する"
        Me.chkEnableSequence.Size = New System.Drawing.Size(200, 20)
        Me.chkEnableSequence.TabIndex = 0
        '
        'lblSeqPosition
        '
        Me.lblSeqPosition.Location = New System.Drawing.Point(12, 56)
        Me.lblSeqPosition.Name = "lblSeqPosition"
        Me.lblSeqPosition.Size = New System.Drawing.Size(60, 16)
        Me.lblSeqPosition.TabIndex = 1
        Me.lblSeqPosition.Text = "付与位置:"
        '
        'cmbSequencePosition
        '
        Me.cmbSequencePosition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSequencePosition.Location = New System.Drawing.Point(92, 53)
        Me.cmbSequencePosition.Name = "cmbSequencePosition"
        Me.cmbSequencePosition.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSequencePosition.Properties.Items.AddRange(New Object() {"末尾に付与（name-01）", "先頭に付与（01-name）", "連番のみへ置換（prefix01suffix）"})
        Me.cmbSequencePosition.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbSequencePosition.SelectedIndex = 0
        Me.cmbSequencePosition.Size = New System.Drawing.Size(262, 22)
        Me.cmbSequencePosition.TabIndex = 2
        '
        'lblStartNumber
        '
        Me.lblStartNumber.Location = New System.Drawing.Point(12, 84)
        Me.lblStartNumber.Name = "lblStartNumber"
        Me.lblStartNumber.Size = New System.Drawing.Size(60, 16)
        Me.lblStartNumber.TabIndex = 3
        Me.lblStartNumber.Text = "開始番号:"
        '
        'spnStartNumber
        '
        Me.spnStartNumber.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnStartNumber.Location = New System.Drawing.Point(92, 81)
        Me.spnStartNumber.Name = "spnStartNumber"
        Me.spnStartNumber.Properties.IsFloatValue = False
        Me.spnStartNumber.Properties.MaxValue = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.spnStartNumber.Properties.MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.spnStartNumber.Size = New System.Drawing.Size(80, 22)
        Me.spnStartNumber.TabIndex = 4
        '
        'lblZeroPad
        '
        Me.lblZeroPad.Location = New System.Drawing.Point(186, 84)
        Me.lblZeroPad.Name = "lblZeroPad"
        Me.lblZeroPad.Size = New System.Drawing.Size(66, 16)
        Me.lblZeroPad.TabIndex = 5
        Me.lblZeroPad.Text = "0埋め桁数:"
        '
        'spnZeroPadDigits
        '
        Me.spnZeroPadDigits.EditValue = New Decimal(New Integer() {2, 0, 0, 0})
        Me.spnZeroPadDigits.Location = New System.Drawing.Point(258, 81)
        Me.spnZeroPadDigits.Name = "spnZeroPadDigits"
        Me.spnZeroPadDigits.Properties.IsFloatValue = False
        Me.spnZeroPadDigits.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.spnZeroPadDigits.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spnZeroPadDigits.Size = New System.Drawing.Size(76, 22)
        Me.spnZeroPadDigits.TabIndex = 6
        '
        'lblSeparator
        '
        Me.lblSeparator.Location = New System.Drawing.Point(12, 112)
        Me.lblSeparator.Name = "lblSeparator"
        Me.lblSeparator.Size = New System.Drawing.Size(66, 16)
        Me.lblSeparator.TabIndex = 7
        Me.lblSeparator.Text = "区切り文字:"
        '
        'txtSequenceSeparator
        '
        Me.txtSequenceSeparator.EditValue = "-"
        Me.txtSequenceSeparator.Location = New System.Drawing.Point(92, 109)
        Me.txtSequenceSeparator.Name = "txtSequenceSeparator"
        Me.txtSequenceSeparator.Properties.NullValuePrompt = "なし（例: - / _）"
        Me.txtSequenceSeparator.Size = New System.Drawing.Size(80, 22)
        Me.txtSequenceSeparator.TabIndex = 8
        '
        'lblSortOrder
        '
        Me.lblSortOrder.Location = New System.Drawing.Point(12, 140)
        Me.lblSortOrder.Name = "lblSortOrder"
        Me.lblSortOrder.Size = New System.Drawing.Size(72, 16)
        Me.lblSortOrder.TabIndex = 9
        Me.lblSortOrder.Text = "採番の順番:"
        '
        'cmbSortOrder
        '
        Me.cmbSortOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSortOrder.Location = New System.Drawing.Point(92, 137)
        Me.cmbSortOrder.Name = "cmbSortOrder"
        Me.cmbSortOrder.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbSortOrder.Properties.Items.AddRange(New Object() {"現在の表示順", "ファイル名昇順", "更新日時昇順（古い順）"})
        Me.cmbSortOrder.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbSortOrder.SelectedIndex = 0
        Me.cmbSortOrder.Size = New System.Drawing.Size(262, 22)
        Me.cmbSortOrder.TabIndex = 10
        '
        'grpSafety
        '
        Me.grpSafety.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpSafety.AppearanceCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.grpSafety.AppearanceCaption.Options.UseFont = True
        Me.grpSafety.AppearanceCaption.Options.UseForeColor = True
        Me.grpSafety.Controls.Add(Me.btnResetRules)
        Me.grpSafety.Controls.Add(Me.chkAutoResolveConflicts)
        Me.grpSafety.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSafety.Location = New System.Drawing.Point(10, 546)
        Me.grpSafety.Name = "grpSafety"
        Me.grpSafety.Size = New System.Drawing.Size(368, 88)
        Me.grpSafety.TabIndex = 4
        Me.grpSafety.Text = "5. 重複回避・リセット"
        '
        'chkAutoResolveConflicts
        '
        Me.chkAutoResolveConflicts.EditValue = True
        Me.chkAutoResolveConflicts.Location = New System.Drawing.Point(12, 28)
        Me.chkAutoResolveConflicts.Name = "chkAutoResolveConflicts"
        Me.chkAutoResolveConflicts.Properties.Caption = "重複ファイル名を自動で連番回避する（-1, -2...）"
        Me.chkAutoResolveConflicts.Size = New System.Drawing.Size(340, 20)
        Me.chkAutoResolveConflicts.TabIndex = 0
        '
        'btnResetRules
        '
        Me.btnResetRules.Location = New System.Drawing.Point(12, 52)
        Me.btnResetRules.Name = "btnResetRules"
        Me.btnResetRules.Size = New System.Drawing.Size(186, 26)
        Me.btnResetRules.TabIndex = 1
        Me.btnResetRules.Text = "入力ルールをリセット"
        '
        'pnlPreviewTop
        '
        Me.pnlPreviewTop.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlPreviewTop.Controls.Add(Me.lblPreviewSummary)
        Me.pnlPreviewTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPreviewTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlPreviewTop.Name = "pnlPreviewTop"
        Me.pnlPreviewTop.Size = New System.Drawing.Size(670, 34)
        Me.pnlPreviewTop.TabIndex = 0
        '
        'lblPreviewSummary
        '
        Me.lblPreviewSummary.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblPreviewSummary.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.lblPreviewSummary.Appearance.Options.UseFont = True
        Me.lblPreviewSummary.Appearance.Options.UseForeColor = True
        Me.lblPreviewSummary.Location = New System.Drawing.Point(12, 9)
        Me.lblPreviewSummary.Name = "lblPreviewSummary"
        Me.lblPreviewSummary.Size = New System.Drawing.Size(420, 16)
        Me.lblPreviewSummary.TabIndex = 0
        Me.lblPreviewSummary.Text = "変更前後プレビュー"
        '
        'grdPreview
        '
        Me.grdPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdPreview.Location = New System.Drawing.Point(0, 34)
        Me.grdPreview.MainView = Me.gvPreview
        Me.grdPreview.Name = "grdPreview"
        Me.grdPreview.Size = New System.Drawing.Size(670, 530)
        Me.grdPreview.TabIndex = 1
        Me.grdPreview.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvPreview})
        '
        'gvPreview
        '
        Me.gvPreview.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colOrder, Me.colOriginalName, Me.colNewName, Me.colStatus, Me.colMessage})
        Me.gvPreview.GridControl = Me.grdPreview
        Me.gvPreview.Name = "gvPreview"
        Me.gvPreview.OptionsBehavior.Editable = False
        Me.gvPreview.OptionsCustomization.AllowFilter = False
        Me.gvPreview.OptionsCustomization.AllowGroup = False
        Me.gvPreview.OptionsCustomization.AllowSort = False
        Me.gvPreview.OptionsMenu.EnableColumnMenu = False
        Me.gvPreview.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvPreview.OptionsView.EnableAppearanceEvenRow = True
        Me.gvPreview.OptionsView.ShowGroupPanel = False
        Me.gvPreview.OptionsView.ShowIndicator = False
        Me.gvPreview.RowHeight = 26
        '
        'colOrder
        '
        Me.colOrder.Caption = "#"
        Me.colOrder.FieldName = "OrderIndex"
        Me.colOrder.MaxWidth = 48
        Me.colOrder.MinWidth = 36
        Me.colOrder.Name = "colOrder"
        Me.colOrder.Visible = True
        Me.colOrder.VisibleIndex = 0
        Me.colOrder.Width = 40
        '
        'colOriginalName
        '
        Me.colOriginalName.Caption = "変更前ファイル名"
        Me.colOriginalName.FieldName = "OriginalFileName"
        Me.colOriginalName.Name = "colOriginalName"
        Me.colOriginalName.Visible = True
        Me.colOriginalName.VisibleIndex = 1
        Me.colOriginalName.Width = 195
        '
        'colNewName
        '
        Me.colNewName.Caption = "変更後ファイル名"
        Me.colNewName.FieldName = "NewFileName"
        Me.colNewName.Name = "colNewName"
        Me.colNewName.Visible = True
        Me.colNewName.VisibleIndex = 2
        Me.colNewName.Width = 215
        '
        'colStatus
        '
        Me.colStatus.Caption = "状態"
        Me.colStatus.FieldName = "StatusText"
        Me.colStatus.Name = "colStatus"
        Me.colStatus.Visible = True
        Me.colStatus.VisibleIndex = 3
        Me.colStatus.Width = 90
        '
        'colMessage
        '
        Me.colMessage.Caption = "詳細"
        Me.colMessage.FieldName = "Message"
        Me.colMessage.Name = "colMessage"
        Me.colMessage.Visible = True
        Me.colMessage.VisibleIndex = 4
        Me.colMessage.Width = 140
        '
        'BatchRenameForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1060, 680)
        Me.Controls.Add(Me.splMain)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.MinimumSize = New System.Drawing.Size(920, 560)
        Me.Name = "BatchRenameForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "一括リネーム"
        CType(Me.barManagerRename, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pmPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        CType(Me.prgRename.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.splMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splMain.ResumeLayout(False)
        Me.pnlSettingsScroll.ResumeLayout(False)
        CType(Me.grpReplace, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpReplace.ResumeLayout(False)
        Me.grpReplace.PerformLayout()
        CType(Me.txtSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtReplace.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkIgnoreCase.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpSeo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSeo.ResumeLayout(False)
        CType(Me.chkSpaceToHyphen.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkCollapseHyphens.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkToLowerCase.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkNormalizeFullWidth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpAffix, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAffix.ResumeLayout(False)
        Me.grpAffix.PerformLayout()
        CType(Me.txtPrefix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSuffix.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpSequence, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSequence.ResumeLayout(False)
        Me.grpSequence.PerformLayout()
        CType(Me.chkEnableSequence.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSequencePosition.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnStartNumber.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnZeroPadDigits.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSequenceSeparator.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbSortOrder.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpSafety, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSafety.ResumeLayout(False)
        CType(Me.chkAutoResolveConflicts.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlPreviewTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPreviewTop.ResumeLayout(False)
        Me.pnlPreviewTop.PerformLayout()
        CType(Me.grdPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents barManagerRename As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents pmPreview As DevExpress.XtraBars.PopupMenu
    Friend WithEvents bbiPreviewCopyOldName As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiPreviewCopyNewName As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiPreviewCopyPath As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents bbiPreviewOpenExplorer As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents pnlHeader As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblHeaderTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblHeaderSubtitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlBottom As DevExpress.XtraEditors.PanelControl
    Friend WithEvents prgRename As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents lblProgressStatus As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnCancelWork As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnUndoLast As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnExecuteRename As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents splMain As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents pnlSettingsScroll As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents grpReplace As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblSearch As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtSearch As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblReplace As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtReplace As DevExpress.XtraEditors.TextEdit
    Friend WithEvents chkIgnoreCase As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents grpSeo As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnApplySeoPreset As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkSpaceToHyphen As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkCollapseHyphens As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkToLowerCase As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents chkNormalizeFullWidth As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents grpAffix As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblPrefix As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtPrefix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblSuffix As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtSuffix As DevExpress.XtraEditors.TextEdit
    Friend WithEvents grpSequence As DevExpress.XtraEditors.GroupControl
    Friend WithEvents chkEnableSequence As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblSeqPosition As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmbSequencePosition As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblStartNumber As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spnStartNumber As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblZeroPad As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spnZeroPadDigits As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblSeparator As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtSequenceSeparator As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblSortOrder As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmbSortOrder As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents grpSafety As DevExpress.XtraEditors.GroupControl
    Friend WithEvents chkAutoResolveConflicts As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents btnResetRules As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlPreviewTop As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblPreviewSummary As DevExpress.XtraEditors.LabelControl
    Friend WithEvents grdPreview As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvPreview As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colOrder As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colOriginalName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colNewName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colStatus As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colMessage As DevExpress.XtraGrid.Columns.GridColumn

End Class
