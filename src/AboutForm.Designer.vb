<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
    Inherits DevExpress.XtraEditors.XtraForm

    'Form は dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlHeader = New DevExpress.XtraEditors.PanelControl()
        Me.lblAppLogo = New DevExpress.XtraEditors.LabelControl()
        Me.lblAppName = New DevExpress.XtraEditors.LabelControl()
        Me.lblVersion = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBody = New DevExpress.XtraEditors.PanelControl()
        Me.pnlCard = New DevExpress.XtraEditors.PanelControl()
        Me.lblDescription = New DevExpress.XtraEditors.LabelControl()
        Me.lblSupportedFormats = New DevExpress.XtraEditors.LabelControl()
        Me.lblEnvironment = New DevExpress.XtraEditors.LabelControl()
        Me.lnkCredit = New DevExpress.XtraEditors.LabelControl()
        Me.pnlBottom = New DevExpress.XtraEditors.PanelControl()
        Me.btnCheckLatest = New DevExpress.XtraEditors.SimpleButton()
        Me.btnOpenDalrilin = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBody.SuspendLayout()
        CType(Me.pnlCard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCard.SuspendLayout()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.Appearance.BackColor = System.Drawing.Color.FromArgb(27, 58, 92)
        Me.pnlHeader.Appearance.Options.UseBackColor = True
        Me.pnlHeader.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlHeader.Controls.Add(Me.lblVersion)
        Me.pnlHeader.Controls.Add(Me.lblAppName)
        Me.pnlHeader.Controls.Add(Me.lblAppLogo)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(540, 82)
        Me.pnlHeader.TabIndex = 0
        '
        'lblAppLogo
        '
        Me.lblAppLogo.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblAppLogo.Location = New System.Drawing.Point(18, 17)
        Me.lblAppLogo.Name = "lblAppLogo"
        Me.lblAppLogo.Size = New System.Drawing.Size(48, 48)
        Me.lblAppLogo.TabIndex = 0
        Me.lblAppLogo.Text = ""
        '
        'lblAppName
        '
        Me.lblAppName.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblAppName.Appearance.ForeColor = System.Drawing.Color.White
        Me.lblAppName.Appearance.Options.UseFont = True
        Me.lblAppName.Appearance.Options.UseForeColor = True
        Me.lblAppName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblAppName.Location = New System.Drawing.Point(78, 18)
        Me.lblAppName.Name = "lblAppName"
        Me.lblAppName.Size = New System.Drawing.Size(446, 24)
        Me.lblAppName.TabIndex = 1
        Me.lblAppName.Text = "WebP・AVIF・SVG対応 Web画像管理ビューワー by DALRILIN2"
        '
        'lblVersion
        '
        Me.lblVersion.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!)
        Me.lblVersion.Appearance.ForeColor = System.Drawing.Color.FromArgb(203, 213, 225)
        Me.lblVersion.Appearance.Options.UseFont = True
        Me.lblVersion.Appearance.Options.UseForeColor = True
        Me.lblVersion.Location = New System.Drawing.Point(78, 46)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(260, 16)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "バージョン 1.0.0  |  Copyright (C) DALRILIN2"
        '
        'pnlBody
        '
        Me.pnlBody.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBody.Controls.Add(Me.pnlCard)
        Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBody.Location = New System.Drawing.Point(0, 82)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Padding = New System.Windows.Forms.Padding(16)
        Me.pnlBody.Size = New System.Drawing.Size(540, 200)
        Me.pnlBody.TabIndex = 1
        '
        'pnlCard
        '
        Me.pnlCard.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
        Me.pnlCard.Controls.Add(Me.lnkCredit)
        Me.pnlCard.Controls.Add(Me.lblEnvironment)
        Me.pnlCard.Controls.Add(Me.lblSupportedFormats)
        Me.pnlCard.Controls.Add(Me.lblDescription)
        Me.pnlCard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCard.Location = New System.Drawing.Point(16, 16)
        Me.pnlCard.Name = "pnlCard"
        Me.pnlCard.Size = New System.Drawing.Size(508, 168)
        Me.pnlCard.TabIndex = 0
        '
        'lblDescription
        '
        Me.lblDescription.Appearance.ForeColor = System.Drawing.Color.FromArgb(30, 41, 59)
        Me.lblDescription.Appearance.Options.UseForeColor = True
        Me.lblDescription.Appearance.Options.UseTextOptions = True
        Me.lblDescription.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblDescription.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblDescription.Location = New System.Drawing.Point(16, 14)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(474, 58)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Web制作向けの画像素材を高速サムネイル閲覧・透過チェッカーボード拡大プレビュー・ドラッグ＆ドロップ整理・タグ管理・一括リネーム（元に戻せる）・WebP別名書き出しまで一括管理できる Windows 無料ソフトです。"
        '
        'lblSupportedFormats
        '
        Me.lblSupportedFormats.Appearance.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblSupportedFormats.Appearance.Options.UseForeColor = True
        Me.lblSupportedFormats.Location = New System.Drawing.Point(16, 80)
        Me.lblSupportedFormats.Name = "lblSupportedFormats"
        Me.lblSupportedFormats.Size = New System.Drawing.Size(450, 16)
        Me.lblSupportedFormats.TabIndex = 1
        Me.lblSupportedFormats.Text = "対応形式: WebP / AVIF / SVG / PNG / JPG / GIF / BMP / ICO"
        '
        'lblEnvironment
        '
        Me.lblEnvironment.Appearance.ForeColor = System.Drawing.Color.FromArgb(71, 85, 105)
        Me.lblEnvironment.Appearance.Options.UseForeColor = True
        Me.lblEnvironment.Location = New System.Drawing.Point(16, 104)
        Me.lblEnvironment.Name = "lblEnvironment"
        Me.lblEnvironment.Size = New System.Drawing.Size(450, 16)
        Me.lblEnvironment.TabIndex = 2
        Me.lblEnvironment.Text = "提供元: HP作成ソフト DALRILIN2 公式フリーソフト"
        '
        'lnkCredit
        '
        Me.lnkCredit.Appearance.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Underline)
        Me.lnkCredit.Appearance.ForeColor = System.Drawing.Color.FromArgb(43, 91, 158)
        Me.lnkCredit.Appearance.Options.UseFont = True
        Me.lnkCredit.Appearance.Options.UseForeColor = True
        Me.lnkCredit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lnkCredit.Location = New System.Drawing.Point(16, 132)
        Me.lnkCredit.Name = "lnkCredit"
        Me.lnkCredit.Size = New System.Drawing.Size(340, 16)
        Me.lnkCredit.TabIndex = 3
        Me.lnkCredit.Text = "提供：HP作成ソフト DALRILIN2（https://vendor.example/）"
        '
        'pnlBottom
        '
        Me.pnlBottom.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.pnlBottom.Controls.Add(Me.btnClose)
        Me.pnlBottom.Controls.Add(Me.btnOpenDalrilin)
        Me.pnlBottom.Controls.Add(Me.btnCheckLatest)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 282)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(540, 54)
        Me.pnlBottom.TabIndex = 2
        '
        'btnCheckLatest
        '
        Me.btnCheckLatest.Location = New System.Drawing.Point(16, 11)
        Me.btnCheckLatest.Name = "btnCheckLatest"
        Me.btnCheckLatest.Size = New System.Drawing.Size(148, 32)
        Me.btnCheckLatest.TabIndex = 0
        Me.btnCheckLatest.Text = "最新版を確認"
        '
        'btnOpenDalrilin
        '
        Me.btnOpenDalrilin.Location = New System.Drawing.Point(172, 11)
        Me.btnOpenDalrilin.Name = "btnOpenDalrilin"
        Me.btnOpenDalrilin.Size = New System.Drawing.Size(184, 32)
        Me.btnOpenDalrilin.TabIndex = 1
        Me.btnOpenDalrilin.Text = "DALRILIN2公式サイト"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(432, 11)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(92, 32)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "閉じる"
        '
        'AboutForm
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(540, 336)
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "バージョン情報"
        CType(Me.pnlHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.pnlBody, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBody.ResumeLayout(False)
        CType(Me.pnlCard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCard.ResumeLayout(False)
        Me.pnlCard.PerformLayout()
        CType(Me.pnlBottom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblAppLogo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblAppName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblVersion As DevExpress.XtraEditors.LabelControl

    Friend WithEvents pnlBody As DevExpress.XtraEditors.PanelControl
    Friend WithEvents pnlCard As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblDescription As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblSupportedFormats As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblEnvironment As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lnkCredit As DevExpress.XtraEditors.LabelControl

    Friend WithEvents pnlBottom As DevExpress.XtraEditors.PanelControl
    Friend WithEvents btnCheckLatest As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnOpenDalrilin As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton

End Class
