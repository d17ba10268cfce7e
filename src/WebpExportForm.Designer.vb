<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class WebpExportForm
    Inherits DevExpress.XtraEditors.XtraForm

    'フォームが dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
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
        Me.pnlHeader = New DevExpress.XtraEditors.PanelControl()
        Me.lblHeaderTitle = New DevExpress.XtraEditors.LabelControl()
        Me.lblHeaderSubtitle = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBody = New DevExpress.XtraEditors.PanelControl()
        Me.grpQuality = New DevExpress.XtraEditors.GroupControl()
        Me.lblQualityCaption = New DevExpress.XtraEditors.LabelControl()
        Me.trkQuality = New DevExpress.XtraEditors.TrackBarControl()
        Me.lblQualityValue = New DevExpress.XtraEditors.LabelControl()
        Me.chkLossless = New DevExpress.XtraEditors.CheckEdit()
        Me.grpSize = New DevExpress.XtraEditors.GroupControl()
        Me.chkEnableResize = New DevExpress.XtraEditors.CheckEdit()
        Me.lblMaxWidth = New DevExpress.XtraEditors.LabelControl()
        Me.spnMaxWidth = New DevExpress.XtraEditors.SpinEdit()
        Me.lblMaxHeight = New DevExpress.XtraEditors.LabelControl()
        Me.spnMaxHeight = New DevExpress.XtraEditors.SpinEdit()
        Me.lblSvgSide = New DevExpress.XtraEditors.LabelControl()
        Me.spnSvgMaxSide = New DevExpress.XtraEditors.SpinEdit()
        Me.grpOutput = New DevExpress.XtraEditors.GroupControl()
        Me.chkUseSourceDir = New DevExpress.XtraEditors.CheckEdit()
        Me.txtOutputDir = New DevExpress.XtraEditors.TextEdit()
        Me.btnBrowseOutputDir = New DevExpress.XtraEditors.SimpleButton()
        Me.lblConflict = New DevExpress.XtraEditors.LabelControl()
        Me.cmbConflictAction = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.pnlBottom = New DevExpress.XtraEditors.PanelControl()
        Me.prgExport = New DevExpress.XtraEditors.ProgressBarControl()
        Me.lblStatus = New DevExpress.XtraEditors.LabelControl()
        Me.btnCancelWork = New DevExpress.XtraEditors.SimpleButton()
        Me.btnExport = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBody.SuspendLayout()
        CType(Me.grpQuality, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpQuality.SuspendLayout()
        CType(Me.trkQuality, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkQuality.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkLossless.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSize.SuspendLayout()
        CType(Me.chkEnableResize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnMaxWidth.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnMaxHeight.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spnSvgMaxSide.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOutput.SuspendLayout()
        CType(Me.chkUseSourceDir.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtOutputDir.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbConflictAction.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        CType(Me.prgExport.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.pnlHeader.Size = New System.Drawing.Size(640, 56)
        Me.pnlHeader.TabIndex = 0
        '
        'lblHeaderTitle
        '
        Me.lblHeaderTitle.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 11.5!, System.Drawing.FontStyle.Bold)
        Me.lblHeaderTitle.Appearance.ForeColor = System.Drawing.Color.White
        Me.lblHeaderTitle.Appearance.Options.UseFont = True
        Me.lblHeaderTitle.Appearance.Options.UseForeColor = True
        Me.lblHeaderTitle.Location = New System.Drawing.Point(16, 9)
        Me.lblHeaderTitle.Name = "lblHeaderTitle"
        Me.lblHeaderTitle.Size = New System.Drawing.Size(290, 21)
        Me.lblHeaderTitle.TabIndex = 0
        Me.lblHeaderTitle.Text = "選択画像を WebP で別名書き出し"
        '
        'lblHeaderSubtitle
        '
        Me.lblHeaderSubtitle.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblHeaderSubtitle.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.lblHeaderSubtitle.Appearance.Options.UseFont = True
        Me.lblHeaderSubtitle.Appearance.Options.UseForeColor = True
        Me.lblHeaderSubtitle.Location = New System.Drawing.Point(18, 33)
        Me.lblHeaderSubtitle.Name = "lblHeaderSubtitle"
        Me.lblHeaderSubtitle.Size = New System.Drawing.Size(480, 15)
        Me.lblHeaderSubtitle.TabIndex = 1
        Me.lblHeaderSubtitle.Text = "対象画像: 0件（透過チャンネル保持・SVGラスタライズ対応）"
        '
        'pnlBody
        '
        Me.pnlBody.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBody.Controls.Add(Me.grpOutput)
        Me.pnlBody.Controls.Add(Me.grpSize)
        Me.pnlBody.Controls.Add(Me.grpQuality)
        Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBody.Location = New System.Drawing.Point(0, 56)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Padding = New System.Windows.Forms.Padding(14)
        Me.pnlBody.Size = New System.Drawing.Size(640, 346)
        Me.pnlBody.TabIndex = 1
        '
        'grpQuality
        '
        Me.grpQuality.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpQuality.AppearanceCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.grpQuality.AppearanceCaption.Options.UseFont = True
        Me.grpQuality.AppearanceCaption.Options.UseForeColor = True
        Me.grpQuality.Controls.Add(Me.chkLossless)
        Me.grpQuality.Controls.Add(Me.lblQualityValue)
        Me.grpQuality.Controls.Add(Me.trkQuality)
        Me.grpQuality.Controls.Add(Me.lblQualityCaption)
        Me.grpQuality.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpQuality.Location = New System.Drawing.Point(14, 14)
        Me.grpQuality.Name = "grpQuality"
        Me.grpQuality.Size = New System.Drawing.Size(612, 98)
        Me.grpQuality.TabIndex = 0
        Me.grpQuality.Text = "画質・圧縮方式"
        '
        'lblQualityCaption
        '
        Me.lblQualityCaption.Location = New System.Drawing.Point(14, 34)
        Me.lblQualityCaption.Name = "lblQualityCaption"
        Me.lblQualityCaption.Size = New System.Drawing.Size(68, 16)
        Me.lblQualityCaption.TabIndex = 0
        Me.lblQualityCaption.Text = "WebP品質:"
        '
        'trkQuality
        '
        Me.trkQuality.EditValue = 82
        Me.trkQuality.Location = New System.Drawing.Point(88, 26)
        Me.trkQuality.Name = "trkQuality"
        Me.trkQuality.Properties.Maximum = 100
        Me.trkQuality.Properties.Minimum = 1
        Me.trkQuality.Properties.TickFrequency = 10
        Me.trkQuality.Size = New System.Drawing.Size(408, 34)
        Me.trkQuality.TabIndex = 1
        Me.trkQuality.Value = 82
        '
        'lblQualityValue
        '
        Me.lblQualityValue.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblQualityValue.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.lblQualityValue.Appearance.Options.UseFont = True
        Me.lblQualityValue.Appearance.Options.UseForeColor = True
        Me.lblQualityValue.Location = New System.Drawing.Point(506, 32)
        Me.lblQualityValue.Name = "lblQualityValue"
        Me.lblQualityValue.Size = New System.Drawing.Size(90, 18)
        Me.lblQualityValue.TabIndex = 2
        Me.lblQualityValue.Text = "82 / 100"
        '
        'chkLossless
        '
        Me.chkLossless.Location = New System.Drawing.Point(14, 68)
        Me.chkLossless.Name = "chkLossless"
        Me.chkLossless.Properties.Caption = "ロスレス圧縮（画質劣化なし・UIパーツやロゴ素材向け）"
        Me.chkLossless.Size = New System.Drawing.Size(420, 20)
        Me.chkLossless.TabIndex = 3
        '
        'grpSize
        '
        Me.grpSize.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpSize.AppearanceCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.grpSize.AppearanceCaption.Options.UseFont = True
        Me.grpSize.AppearanceCaption.Options.UseForeColor = True
        Me.grpSize.Controls.Add(Me.spnSvgMaxSide)
        Me.grpSize.Controls.Add(Me.lblSvgSide)
        Me.grpSize.Controls.Add(Me.spnMaxHeight)
        Me.grpSize.Controls.Add(Me.lblMaxHeight)
        Me.grpSize.Controls.Add(Me.spnMaxWidth)
        Me.grpSize.Controls.Add(Me.lblMaxWidth)
        Me.grpSize.Controls.Add(Me.chkEnableResize)
        Me.grpSize.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSize.Location = New System.Drawing.Point(14, 112)
        Me.grpSize.Name = "grpSize"
        Me.grpSize.Size = New System.Drawing.Size(612, 112)
        Me.grpSize.TabIndex = 1
        Me.grpSize.Text = "リサイズ・SVGラスタライズ設定"
        '
        'chkEnableResize
        '
        Me.chkEnableResize.Location = New System.Drawing.Point(14, 28)
        Me.chkEnableResize.Name = "chkEnableResize"
        Me.chkEnableResize.Properties.Caption = "指定サイズ以内に縮小する（縦横比維持・元より小さい画像は拡大しない）"
        Me.chkEnableResize.Size = New System.Drawing.Size(480, 20)
        Me.chkEnableResize.TabIndex = 0
        '
        'lblMaxWidth
        '
        Me.lblMaxWidth.Location = New System.Drawing.Point(34, 56)
        Me.lblMaxWidth.Name = "lblMaxWidth"
        Me.lblMaxWidth.Size = New System.Drawing.Size(68, 16)
        Me.lblMaxWidth.TabIndex = 1
        Me.lblMaxWidth.Text = "最大幅 (px):"
        '
        'spnMaxWidth
        '
        Me.spnMaxWidth.EditValue = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.spnMaxWidth.Enabled = False
        Me.spnMaxWidth.Location = New System.Drawing.Point(110, 53)
        Me.spnMaxWidth.Name = "spnMaxWidth"
        Me.spnMaxWidth.Properties.IsFloatValue = False
        Me.spnMaxWidth.Properties.MaxValue = New Decimal(New Integer() {8000, 0, 0, 0})
        Me.spnMaxWidth.Properties.MinValue = New Decimal(New Integer() {64, 0, 0, 0})
        Me.spnMaxWidth.Size = New System.Drawing.Size(96, 22)
        Me.spnMaxWidth.TabIndex = 2
        '
        'lblMaxHeight
        '
        Me.lblMaxHeight.Location = New System.Drawing.Point(230, 56)
        Me.lblMaxHeight.Name = "lblMaxHeight"
        Me.lblMaxHeight.Size = New System.Drawing.Size(80, 16)
        Me.lblMaxHeight.TabIndex = 3
        Me.lblMaxHeight.Text = "最大高さ (px):"
        '
        'spnMaxHeight
        '
        Me.spnMaxHeight.EditValue = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.spnMaxHeight.Enabled = False
        Me.spnMaxHeight.Location = New System.Drawing.Point(316, 53)
        Me.spnMaxHeight.Name = "spnMaxHeight"
        Me.spnMaxHeight.Properties.IsFloatValue = False
        Me.spnMaxHeight.Properties.MaxValue = New Decimal(New Integer() {8000, 0, 0, 0})
        Me.spnMaxHeight.Properties.MinValue = New Decimal(New Integer() {64, 0, 0, 0})
        Me.spnMaxHeight.Size = New System.Drawing.Size(96, 22)
        Me.spnMaxHeight.TabIndex = 4
        '
        'lblSvgSide
        '
        Me.lblSvgSide.Location = New System.Drawing.Point(14, 84)
        Me.lblSvgSide.Name = "lblSvgSide"
        Me.lblSvgSide.Size = New System.Drawing.Size(176, 16)
        Me.lblSvgSide.TabIndex = 5
        Me.lblSvgSide.Text = "SVG書き出し時の長辺サイズ (px):"
        '
        'spnSvgMaxSide
        '
        Me.spnSvgMaxSide.EditValue = New Decimal(New Integer() {1200, 0, 0, 0})
        Me.spnSvgMaxSide.Location = New System.Drawing.Point(198, 81)
        Me.spnSvgMaxSide.Name = "spnSvgMaxSide"
        Me.spnSvgMaxSide.Properties.IsFloatValue = False
        Me.spnSvgMaxSide.Properties.MaxValue = New Decimal(New Integer() {4096, 0, 0, 0})
        Me.spnSvgMaxSide.Properties.MinValue = New Decimal(New Integer() {64, 0, 0, 0})
        Me.spnSvgMaxSide.Size = New System.Drawing.Size(96, 22)
        Me.spnSvgMaxSide.TabIndex = 6
        '
        'grpOutput
        '
        Me.grpOutput.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpOutput.AppearanceCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.grpOutput.AppearanceCaption.Options.UseFont = True
        Me.grpOutput.AppearanceCaption.Options.UseForeColor = True
        Me.grpOutput.Controls.Add(Me.cmbConflictAction)
        Me.grpOutput.Controls.Add(Me.lblConflict)
        Me.grpOutput.Controls.Add(Me.btnBrowseOutputDir)
        Me.grpOutput.Controls.Add(Me.txtOutputDir)
        Me.grpOutput.Controls.Add(Me.chkUseSourceDir)
        Me.grpOutput.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpOutput.Location = New System.Drawing.Point(14, 224)
        Me.grpOutput.Name = "grpOutput"
        Me.grpOutput.Size = New System.Drawing.Size(612, 114)
        Me.grpOutput.TabIndex = 2
        Me.grpOutput.Text = "保存先・同名ファイル処理"
        '
        'chkUseSourceDir
        '
        Me.chkUseSourceDir.EditValue = True
        Me.chkUseSourceDir.Location = New System.Drawing.Point(14, 28)
        Me.chkUseSourceDir.Name = "chkUseSourceDir"
        Me.chkUseSourceDir.Properties.Caption = "元画像と同じフォルダへ別名書き出しする"
        Me.chkUseSourceDir.Size = New System.Drawing.Size(340, 20)
        Me.chkUseSourceDir.TabIndex = 0
        '
        'txtOutputDir
        '
        Me.txtOutputDir.Enabled = False
        Me.txtOutputDir.Location = New System.Drawing.Point(14, 54)
        Me.txtOutputDir.Name = "txtOutputDir"
        Me.txtOutputDir.Properties.NullValuePrompt = "保存先フォルダを選択してください"
        Me.txtOutputDir.Size = New System.Drawing.Size(478, 22)
        Me.txtOutputDir.TabIndex = 1
        '
        'btnBrowseOutputDir
        '
        Me.btnBrowseOutputDir.Enabled = False
        Me.btnBrowseOutputDir.Location = New System.Drawing.Point(500, 52)
        Me.btnBrowseOutputDir.Name = "btnBrowseOutputDir"
        Me.btnBrowseOutputDir.Size = New System.Drawing.Size(98, 26)
        Me.btnBrowseOutputDir.TabIndex = 2
        Me.btnBrowseOutputDir.Text = "参照..."
        '
        'lblConflict
        '
        Me.lblConflict.Location = New System.Drawing.Point(14, 86)
        Me.lblConflict.Name = "lblConflict"
        Me.lblConflict.Size = New System.Drawing.Size(112, 16)
        Me.lblConflict.TabIndex = 3
        Me.lblConflict.Text = "同名WebP存在時:"
        '
        'cmbConflictAction
        '
        Me.cmbConflictAction.Location = New System.Drawing.Point(132, 83)
        Me.cmbConflictAction.Name = "cmbConflictAction"
        Me.cmbConflictAction.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbConflictAction.Properties.Items.AddRange(New Object() {"連番を付けて別名保存（推奨）", "上書き保存（元ファイル保護）", "スキップ"})
        Me.cmbConflictAction.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbConflictAction.SelectedIndex = 0
        Me.cmbConflictAction.Size = New System.Drawing.Size(268, 22)
        Me.cmbConflictAction.TabIndex = 4
        '
        'pnlBottom
        '
        Me.pnlBottom.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBottom.Controls.Add(Me.btnClose)
        Me.pnlBottom.Controls.Add(Me.btnExport)
        Me.pnlBottom.Controls.Add(Me.btnCancelWork)
        Me.pnlBottom.Controls.Add(Me.lblStatus)
        Me.pnlBottom.Controls.Add(Me.prgExport)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 402)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(640, 62)
        Me.pnlBottom.TabIndex = 2
        '
        'prgExport
        '
        Me.prgExport.Location = New System.Drawing.Point(14, 10)
        Me.prgExport.Name = "prgExport"
        Me.prgExport.Properties.ShowTitle = True
        Me.prgExport.Size = New System.Drawing.Size(196, 18)
        Me.prgExport.TabIndex = 0
        '
        'lblStatus
        '
        Me.lblStatus.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblStatus.Appearance.Options.UseForeColor = True
        Me.lblStatus.Location = New System.Drawing.Point(14, 34)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(200, 16)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "準備完了"
        '
        'btnCancelWork
        '
        Me.btnCancelWork.Enabled = False
        Me.btnCancelWork.Location = New System.Drawing.Point(222, 14)
        Me.btnCancelWork.Name = "btnCancelWork"
        Me.btnCancelWork.Size = New System.Drawing.Size(116, 32)
        Me.btnCancelWork.TabIndex = 2
        Me.btnCancelWork.Text = "キャンセル"
        '
        'btnExport
        '
        Me.btnExport.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.btnExport.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnExport.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnExport.Appearance.Options.UseBackColor = True
        Me.btnExport.Appearance.Options.UseFont = True
        Me.btnExport.Appearance.Options.UseForeColor = True
        Me.btnExport.AppearanceDisabled.BackColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.btnExport.AppearanceDisabled.ForeColor = System.Drawing.Color.FromArgb(CType(CType(71, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnExport.AppearanceDisabled.Options.UseBackColor = True
        Me.btnExport.AppearanceDisabled.Options.UseForeColor = True
        Me.btnExport.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnExport.Location = New System.Drawing.Point(346, 14)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(184, 32)
        Me.btnExport.TabIndex = 3
        Me.btnExport.Text = "WebP書き出し開始"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(538, 14)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(88, 32)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "閉じる"
        '
        'WebpExportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(640, 464)
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WebpExportForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "WebP別名書き出し"
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBody.ResumeLayout(False)
        CType(Me.grpQuality, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpQuality.ResumeLayout(False)
        Me.grpQuality.PerformLayout()
        CType(Me.trkQuality.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkQuality, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkLossless.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSize.ResumeLayout(False)
        Me.grpSize.PerformLayout()
        CType(Me.chkEnableResize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnMaxWidth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnMaxHeight.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spnSvgMaxSide.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpOutput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOutput.ResumeLayout(False)
        Me.grpOutput.PerformLayout()
        CType(Me.chkUseSourceDir.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtOutputDir.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbConflictAction.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        CType(Me.prgExport.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblHeaderTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblHeaderSubtitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlBody As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grpQuality As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblQualityCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents trkQuality As DevExpress.XtraEditors.TrackBarControl
    Friend WithEvents lblQualityValue As DevExpress.XtraEditors.LabelControl
    Friend WithEvents chkLossless As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents grpSize As DevExpress.XtraEditors.GroupControl
    Friend WithEvents chkEnableResize As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents lblMaxWidth As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spnMaxWidth As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblMaxHeight As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spnMaxHeight As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents lblSvgSide As DevExpress.XtraEditors.LabelControl
    Friend WithEvents spnSvgMaxSide As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents grpOutput As DevExpress.XtraEditors.GroupControl
    Friend WithEvents chkUseSourceDir As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents txtOutputDir As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnBrowseOutputDir As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblConflict As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmbConflictAction As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents pnlBottom As DevExpress.XtraEditors.PanelControl
    Friend WithEvents prgExport As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents lblStatus As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnCancelWork As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnExport As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton

End Class
