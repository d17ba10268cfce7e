<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SettingsDialog
    Inherits DevExpress.XtraEditors.XtraForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.grpInbox = New DevExpress.XtraEditors.GroupControl()
        Me.lblInboxDescription = New DevExpress.XtraEditors.LabelControl()
        Me.txtInboxPath = New DevExpress.XtraEditors.TextEdit()
        Me.btnBrowseInbox = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOpenInbox = New DevExpress.XtraEditors.SimpleButton()
        Me.grpTransfer = New DevExpress.XtraEditors.GroupControl()
        Me.lblDropModeCaption = New DevExpress.XtraEditors.LabelControl()
        Me.cmbDropMode = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblDragOutModeCaption = New DevExpress.XtraEditors.LabelControl()
        Me.cmbDragOutMode = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblTransferHint = New DevExpress.XtraEditors.LabelControl()
        Me.grpCache = New DevExpress.XtraEditors.GroupControl()
        Me.lblCacheDescription = New DevExpress.XtraEditors.LabelControl()
        Me.lblCacheInfo = New DevExpress.XtraEditors.LabelControl()
        Me.btnClearCache = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlBottom = New DevExpress.XtraEditors.PanelControl()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBody.SuspendLayout()
        CType(Me.grpInbox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInbox.SuspendLayout()
        CType(Me.txtInboxPath.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpTransfer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpTransfer.SuspendLayout()
        CType(Me.cmbDropMode.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDragOutMode.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpCache, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCache.SuspendLayout()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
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
        Me.pnlHeader.Size = New System.Drawing.Size(560, 56)
        Me.pnlHeader.TabIndex = 0
        '
        'lblHeaderTitle
        '
        Me.lblHeaderTitle.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblHeaderTitle.Appearance.ForeColor = System.Drawing.Color.White
        Me.lblHeaderTitle.Appearance.Options.UseFont = True
        Me.lblHeaderTitle.Appearance.Options.UseForeColor = True
        Me.lblHeaderTitle.Location = New System.Drawing.Point(16, 9)
        Me.lblHeaderTitle.Name = "lblHeaderTitle"
        Me.lblHeaderTitle.Size = New System.Drawing.Size(120, 20)
        Me.lblHeaderTitle.TabIndex = 0
        Me.lblHeaderTitle.Text = "詳細設定"
        '
        'lblHeaderSubtitle
        '
        Me.lblHeaderSubtitle.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblHeaderSubtitle.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.lblHeaderSubtitle.Appearance.Options.UseFont = True
        Me.lblHeaderSubtitle.Appearance.Options.UseForeColor = True
        Me.lblHeaderSubtitle.Location = New System.Drawing.Point(18, 33)
        Me.lblHeaderSubtitle.Name = "lblHeaderSubtitle"
        Me.lblHeaderSubtitle.Size = New System.Drawing.Size(440, 15)
        Me.lblHeaderSubtitle.TabIndex = 1
        Me.lblHeaderSubtitle.Text = "インボックス・ファイル操作の既定動作・サムネイルキャッシュを管理します"
        '
        'pnlBody
        '
        Me.pnlBody.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBody.Controls.Add(Me.grpCache)
        Me.pnlBody.Controls.Add(Me.grpTransfer)
        Me.pnlBody.Controls.Add(Me.grpInbox)
        Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBody.Location = New System.Drawing.Point(0, 56)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Padding = New System.Windows.Forms.Padding(14, 12, 14, 12)
        Me.pnlBody.Size = New System.Drawing.Size(560, 342)
        Me.pnlBody.TabIndex = 1
        '
        'grpInbox
        '
        Me.grpInbox.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpInbox.AppearanceCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.grpInbox.AppearanceCaption.Options.UseFont = True
        Me.grpInbox.AppearanceCaption.Options.UseForeColor = True
        Me.grpInbox.Controls.Add(Me.btnOpenInbox)
        Me.grpInbox.Controls.Add(Me.btnBrowseInbox)
        Me.grpInbox.Controls.Add(Me.txtInboxPath)
        Me.grpInbox.Controls.Add(Me.lblInboxDescription)
        Me.grpInbox.Location = New System.Drawing.Point(14, 12)
        Me.grpInbox.Name = "grpInbox"
        Me.grpInbox.Size = New System.Drawing.Size(532, 92)
        Me.grpInbox.TabIndex = 0
        Me.grpInbox.Text = "インボックスフォルダ（未整理画像の受皿）"
        '
        'lblInboxDescription
        '
        Me.lblInboxDescription.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblInboxDescription.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblInboxDescription.Appearance.Options.UseFont = True
        Me.lblInboxDescription.Appearance.Options.UseForeColor = True
        Me.lblInboxDescription.Location = New System.Drawing.Point(14, 30)
        Me.lblInboxDescription.Name = "lblInboxDescription"
        Me.lblInboxDescription.Size = New System.Drawing.Size(440, 15)
        Me.lblInboxDescription.TabIndex = 0
        Me.lblInboxDescription.Text = "未整理画像の取り込み先や起動時の既定フォルダとして使用されます。"
        '
        'txtInboxPath
        '
        Me.txtInboxPath.Location = New System.Drawing.Point(14, 52)
        Me.txtInboxPath.Name = "txtInboxPath"
        Me.txtInboxPath.Properties.NullValuePrompt = "インボックスフォルダのパス"
        Me.txtInboxPath.Size = New System.Drawing.Size(324, 24)
        Me.txtInboxPath.TabIndex = 1
        '
        'btnBrowseInbox
        '
        Me.btnBrowseInbox.Location = New System.Drawing.Point(344, 51)
        Me.btnBrowseInbox.Name = "btnBrowseInbox"
        Me.btnBrowseInbox.Size = New System.Drawing.Size(96, 26)
        Me.btnBrowseInbox.TabIndex = 2
        Me.btnBrowseInbox.Text = "参照..."
        '
        'btnOpenInbox
        '
        Me.btnOpenInbox.Location = New System.Drawing.Point(446, 51)
        Me.btnOpenInbox.Name = "btnOpenInbox"
        Me.btnOpenInbox.Size = New System.Drawing.Size(72, 26)
        Me.btnOpenInbox.TabIndex = 3
        Me.btnOpenInbox.Text = "開く"
        Me.btnOpenInbox.ToolTip = "現在のインボックスフォルダをエクスプローラーで開きます"
        '
        'grpTransfer
        '
        Me.grpTransfer.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpTransfer.AppearanceCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.grpTransfer.AppearanceCaption.Options.UseFont = True
        Me.grpTransfer.AppearanceCaption.Options.UseForeColor = True
        Me.grpTransfer.Controls.Add(Me.lblTransferHint)
        Me.grpTransfer.Controls.Add(Me.cmbDragOutMode)
        Me.grpTransfer.Controls.Add(Me.lblDragOutModeCaption)
        Me.grpTransfer.Controls.Add(Me.cmbDropMode)
        Me.grpTransfer.Controls.Add(Me.lblDropModeCaption)
        Me.grpTransfer.Location = New System.Drawing.Point(14, 114)
        Me.grpTransfer.Name = "grpTransfer"
        Me.grpTransfer.Size = New System.Drawing.Size(532, 114)
        Me.grpTransfer.TabIndex = 1
        Me.grpTransfer.Text = "画像取り込み・ドラッグ持ち出し時の既定動作"
        '
        'lblDropModeCaption
        '
        Me.lblDropModeCaption.Location = New System.Drawing.Point(14, 34)
        Me.lblDropModeCaption.Name = "lblDropModeCaption"
        Me.lblDropModeCaption.Size = New System.Drawing.Size(164, 16)
        Me.lblDropModeCaption.TabIndex = 0
        Me.lblDropModeCaption.Text = "画像取り込み時の動作:"
        '
        'cmbDropMode
        '
        Me.cmbDropMode.Location = New System.Drawing.Point(190, 30)
        Me.cmbDropMode.Name = "cmbDropMode"
        Me.cmbDropMode.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbDropMode.Properties.Items.AddRange(New Object() {"コピー（元ファイルを残す・推奨）", "移動（元の場所からフォルダへ移動）"})
        Me.cmbDropMode.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbDropMode.SelectedIndex = 0
        Me.cmbDropMode.Size = New System.Drawing.Size(328, 24)
        Me.cmbDropMode.TabIndex = 1
        '
        'lblDragOutModeCaption
        '
        Me.lblDragOutModeCaption.Location = New System.Drawing.Point(14, 65)
        Me.lblDragOutModeCaption.Name = "lblDragOutModeCaption"
        Me.lblDragOutModeCaption.Size = New System.Drawing.Size(164, 16)
        Me.lblDragOutModeCaption.TabIndex = 2
        Me.lblDragOutModeCaption.Text = "ドラッグ持ち出し時の動作:"
        '
        'cmbDragOutMode
        '
        Me.cmbDragOutMode.Location = New System.Drawing.Point(190, 61)
        Me.cmbDragOutMode.Name = "cmbDragOutMode"
        Me.cmbDragOutMode.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbDragOutMode.Properties.Items.AddRange(New Object() {"コピー（元画像を残したまま持ち出し・推奨）", "移動（ドロップ先へ移動して元フォルダから除去）"})
        Me.cmbDragOutMode.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbDragOutMode.SelectedIndex = 0
        Me.cmbDragOutMode.Size = New System.Drawing.Size(328, 24)
        Me.cmbDragOutMode.TabIndex = 3
        '
        'lblTransferHint
        '
        Me.lblTransferHint.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.25!)
        Me.lblTransferHint.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblTransferHint.Appearance.Options.UseFont = True
        Me.lblTransferHint.Appearance.Options.UseForeColor = True
        Me.lblTransferHint.Location = New System.Drawing.Point(14, 91)
        Me.lblTransferHint.Name = "lblTransferHint"
        Me.lblTransferHint.Size = New System.Drawing.Size(496, 15)
        Me.lblTransferHint.TabIndex = 4
        Me.lblTransferHint.Text = "※ ドラッグ中に Ctrl キーで一時コピー、Shift キーで一時移動へ切り替えられます。"
        '
        'grpCache
        '
        Me.grpCache.AppearanceCaption.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpCache.AppearanceCaption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(27, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.grpCache.AppearanceCaption.Options.UseFont = True
        Me.grpCache.AppearanceCaption.Options.UseForeColor = True
        Me.grpCache.Controls.Add(Me.btnClearCache)
        Me.grpCache.Controls.Add(Me.lblCacheInfo)
        Me.grpCache.Controls.Add(Me.lblCacheDescription)
        Me.grpCache.Location = New System.Drawing.Point(14, 238)
        Me.grpCache.Name = "grpCache"
        Me.grpCache.Size = New System.Drawing.Size(532, 92)
        Me.grpCache.TabIndex = 2
        Me.grpCache.Text = "サムネイルキャッシュ"
        '
        'lblCacheDescription
        '
        Me.lblCacheDescription.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 8.5!)
        Me.lblCacheDescription.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(116, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.lblCacheDescription.Appearance.Options.UseFont = True
        Me.lblCacheDescription.Appearance.Options.UseForeColor = True
        Me.lblCacheDescription.Location = New System.Drawing.Point(14, 30)
        Me.lblCacheDescription.Name = "lblCacheDescription"
        Me.lblCacheDescription.Size = New System.Drawing.Size(496, 15)
        Me.lblCacheDescription.TabIndex = 0
        Me.lblCacheDescription.Text = "一覧表示を高速化するための一時データです。削除しても元画像やタグ・メモは消えません。"
        '
        'lblCacheInfo
        '
        Me.lblCacheInfo.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.lblCacheInfo.Appearance.Options.UseForeColor = True
        Me.lblCacheInfo.Location = New System.Drawing.Point(14, 58)
        Me.lblCacheInfo.Name = "lblCacheInfo"
        Me.lblCacheInfo.Size = New System.Drawing.Size(324, 16)
        Me.lblCacheInfo.TabIndex = 1
        Me.lblCacheInfo.Text = "現在のキャッシュ容量: 計算中..."
        '
        'btnClearCache
        '
        Me.btnClearCache.Location = New System.Drawing.Point(348, 52)
        Me.btnClearCache.Name = "btnClearCache"
        Me.btnClearCache.Size = New System.Drawing.Size(170, 28)
        Me.btnClearCache.TabIndex = 2
        Me.btnClearCache.Text = "キャッシュを削除..."
        '
        'pnlBottom
        '
        Me.pnlBottom.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOk)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 398)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(560, 54)
        Me.pnlBottom.TabIndex = 2
        '
        'btnOk
        '
        Me.btnOk.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnOk.Appearance.Options.UseFont = True
        Me.btnOk.Location = New System.Drawing.Point(334, 11)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(96, 32)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(438, 11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(108, 32)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "キャンセル"
        '
        'SettingsDialog
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(560, 452)
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "詳細設定 - Web画像管理ビューワー by WELDALIA"
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBody.ResumeLayout(False)
        CType(Me.grpInbox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInbox.ResumeLayout(False)
        Me.grpInbox.PerformLayout()
        CType(Me.txtInboxPath.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpTransfer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpTransfer.ResumeLayout(False)
        Me.grpTransfer.PerformLayout()
        CType(Me.cmbDropMode.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDragOutMode.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpCache, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCache.ResumeLayout(False)
        Me.grpCache.PerformLayout()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblHeaderTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblHeaderSubtitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents pnlBody As DevExpress.XtraEditors.PanelControl
    Friend WithEvents grpInbox As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblInboxDescription As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtInboxPath As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnBrowseInbox As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOpenInbox As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents grpTransfer As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblDropModeCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmbDropMode As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblDragOutModeCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmbDragOutMode As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblTransferHint As DevExpress.XtraEditors.LabelControl
    Friend WithEvents grpCache As DevExpress.XtraEditors.GroupControl
    Friend WithEvents lblCacheDescription As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCacheInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnClearCache As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlBottom As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
End Class
