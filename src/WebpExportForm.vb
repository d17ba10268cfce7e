' A dialog that takes a list of image paths, gathers WebP export settings from its controls and
' runs the export on a WebpExportService without blocking the UI, with progress reporting and
' cancellation. btnExport_Click takes a snapshot of the options, puts the form into a busy state,
' awaits the service, shows a summary, and then restores the controls in its Finally block.
' _isBusy, _workCts and _closeAfterWork are shared by the export handler, the cancel button and
' FormClosing. Closing during an export cancels the token and puts off the real close until that
' Finally block runs. The caller can read TotalSucceededCount and LastSummary, and DialogResult
' becomes OK once any file has succeeded.
Imports System.Globalization
Imports System.Text
Imports System.Threading
Imports DevExpress.XtraEditors
Imports WebAssetVault.Models
Imports WebAssetVault.Services

Public Class WebpExportForm

    ''' <summary>
    ''' Filled only by the constructor. The first entry supplies the default output folder in Load.
    ''' </summary>
    Private ReadOnly _sourcePaths As New List(Of String)
    Private ReadOnly _exportService As WebpExportService
    ''' <summary>
    ''' Holds a value only while an export is running. The Finally block of btnExport_Click disposes
    ''' it and sets it back to Nothing.
    ''' </summary>
    Private _workCts As CancellationTokenSource = Nothing
    Private _isBusy As Boolean = False
    ''' <summary>
    ''' Set when the user agrees to close during an export. While it is set, FormClosing refuses
    ''' further close attempts, and the export's Finally block closes the form once the work has
    ''' unwound.
    ''' </summary>
    Private _closeAfterWork As Boolean = False
    ''' <summary>
    ''' Adds up over every export run in this form instance, whereas LastSummary keeps only the
    ''' latest run.
    ''' </summary>
    Private _totalSucceededCount As Integer = 0

    Public Property LastSummary As WebpExportSummary
    Public ReadOnly Property TotalSucceededCount As Integer
        Get
            Return _totalSucceededCount
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        AppIconHelper.ApplyFormIcon(Me)
        ' No sources are given here, so the count stays 0 and SyncControlStates keeps the export
        ' button disabled.
        _exportService = New WebpExportService(Nothing)
        ApplySvgIcons()
    End Sub

    Public Sub New(sourcePaths As IEnumerable(Of String), decoder As IImageDecoder)
        InitializeComponent()
        AppIconHelper.ApplyFormIcon(Me)
        _exportService = New WebpExportService(decoder)
        If sourcePaths IsNot Nothing Then
            ' Blank and whitespace-only paths are dropped so that the count shown and passed to
            ' the service covers only real entries.
            _sourcePaths.AddRange(sourcePaths.Where(Function(p) Not String.IsNullOrWhiteSpace(p)))
        End If
        ApplySvgIcons()
    End Sub

    Private Sub ApplySvgIcons()
        btnBrowseOutputDir.ImageOptions.SvgImage = SvgIconProvider.GetIcon("folder_open")
        btnBrowseOutputDir.ImageOptions.SvgImageSize = New Size(15, 15)
        btnBrowseOutputDir.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        btnBrowseOutputDir.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter

        btnExport.ImageOptions.SvgImage = SvgIconProvider.GetIcon("export_webp_white")
        btnExport.ImageOptions.SvgImageSize = New Size(16, 16)
        btnExport.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.None
        btnExport.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter

        btnCancelWork.ImageOptions.SvgImage = SvgIconProvider.GetIcon("cancel")
        btnCancelWork.ImageOptions.SvgImageSize = New Size(15, 15)
        btnCancelWork.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        btnCancelWork.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
    End Sub

    Private Sub WebpExportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FormLocationHelper.ApplyChildFormLocation(Me, Owner, 80)

        lblHeaderSubtitle.Text = String.Format(CultureInfo.InvariantCulture, "対象画像: {0}件（透過チャンネル保持・SVG高精細ラスタライズ対応）", _sourcePaths.Count)
        If _sourcePaths.Count > 0 Then
            ' Appending String.Empty turns a Nothing from GetDirectoryName, as for a root path,
            ' into an empty text.
            txtOutputDir.Text = IO.Path.GetDirectoryName(_sourcePaths(0)) & String.Empty
        End If
        SyncControlStates()
    End Sub

    Private Sub WebpExportForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If _isBusy Then
            ' A second close attempt while a cancellation is already pending is refused without
            ' asking again.
            If _closeAfterWork Then
                e.Cancel = True
                Return
            End If

            Dim result = XtraMessageBox.Show(Me, "WebP書き出しを実行中です。中断して閉じますか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result <> DialogResult.Yes Then
                e.Cancel = True
                Return
            End If

            ' Checked again because the message box is modal and the export may finish while it is
            ' open; in that case the close simply goes ahead.
            If _isBusy Then
                _closeAfterWork = True
                e.Cancel = True
                If _workCts IsNot Nothing AndAlso Not _workCts.IsCancellationRequested Then
                    _workCts.Cancel()
                End If
                btnCancelWork.Enabled = False
                lblStatus.Text = "中断しています（完了後に閉じます）..."
                Return
            End If
        End If

        ' Uses the running total, so one successful earlier run still reports OK even if the
        ' latest run produced nothing.
        If _totalSucceededCount > 0 Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub SyncControlStates()
        lblQualityValue.Text = String.Format(CultureInfo.InvariantCulture, "{0} / 100", trkQuality.Value)
        ' Lossless mode ignores quality, so the slider is locked while it is checked.
        trkQuality.Enabled = Not chkLossless.Checked

        spnMaxWidth.Enabled = chkEnableResize.Checked
        spnMaxHeight.Enabled = chkEnableResize.Checked

        txtOutputDir.Enabled = Not chkUseSourceDir.Checked
        btnBrowseOutputDir.Enabled = Not chkUseSourceDir.Checked
        ' Export is offered only when the form is idle and has at least one source path.
        btnExport.Enabled = (Not _isBusy AndAlso _sourcePaths.Count > 0)
    End Sub

    ''' <summary>
    ''' Only the label depends on the slider value, so a full SyncControlStates is not needed here.
    ''' </summary>
    Private Sub trkQuality_EditValueChanged(sender As Object, e As EventArgs) Handles trkQuality.EditValueChanged
        lblQualityValue.Text = String.Format(CultureInfo.InvariantCulture, "{0} / 100", trkQuality.Value)
    End Sub

    Private Sub chkLossless_CheckedChanged(sender As Object, e As EventArgs) Handles chkLossless.CheckedChanged
        SyncControlStates()
    End Sub

    Private Sub chkEnableResize_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableResize.CheckedChanged
        SyncControlStates()
    End Sub

    Private Sub chkUseSourceDir_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseSourceDir.CheckedChanged
        SyncControlStates()
    End Sub

    Private Sub btnBrowseOutputDir_Click(sender As Object, e As EventArgs) Handles btnBrowseOutputDir.Click
        Using dialog As New XtraFolderBrowserDialog()
            dialog.Description = "WebPの保存先フォルダを選択してください"
            ' The dialog starts in the typed folder only if that folder exists on disk.
            If Not String.IsNullOrWhiteSpace(txtOutputDir.Text) AndAlso IO.Directory.Exists(txtOutputDir.Text) Then
                dialog.SelectedPath = txtOutputDir.Text
            End If

            If dialog.ShowDialog(Me) = DialogResult.OK Then
                txtOutputDir.Text = dialog.SelectedPath
            End If
        End Using
    End Sub

    Private Sub btnCancelWork_Click(sender As Object, e As EventArgs) Handles btnCancelWork.Click
        ' The guard skips a second cancel request and the case where the export has already
        ' finished and the source is gone.
        If _workCts IsNot Nothing AndAlso Not _workCts.IsCancellationRequested Then
            _workCts.Cancel()
            btnCancelWork.Enabled = False
            lblStatus.Text = "キャンセル中..."
        End If
    End Sub

    Private Async Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        If _isBusy OrElse _sourcePaths.Count = 0 Then Return
        ' Only a non-blank folder is required here; whether the folder exists is left to the
        ' service.
        If (Not chkUseSourceDir.Checked) AndAlso String.IsNullOrWhiteSpace(txtOutputDir.Text) Then
            XtraMessageBox.Show(Me, "保存先フォルダを指定してください。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim conflictAction = WebpConflictAction.AutoNumber
        ' Index 1 maps to Overwrite and 2 to Skip. Index 0, or -1 when nothing is selected, falls
        ' back to AutoNumber.
        Select Case cmbConflictAction.SelectedIndex
            Case 1
                conflictAction = WebpConflictAction.Overwrite
            Case 2
                conflictAction = WebpConflictAction.Skip
            Case Else
                conflictAction = WebpConflictAction.AutoNumber
        End Select

        ' The values are captured before pnlBody is disabled, so the export uses the settings as
        ' they were when it was clicked.
        Dim options As New WebpExportOptions With {
            .Quality = trkQuality.Value,
            .Lossless = chkLossless.Checked,
            .EnableResize = chkEnableResize.Checked,
            .MaxWidth = CInt(spnMaxWidth.Value),
            .MaxHeight = CInt(spnMaxHeight.Value),
            .SvgRenderMaxSide = CInt(spnSvgMaxSide.Value),
            .UseSourceDirectory = chkUseSourceDir.Checked,
            .OutputDirectory = (txtOutputDir.Text & String.Empty).Trim(),
            .ConflictAction = conflictAction
        }

        _isBusy = True
        _workCts = New CancellationTokenSource()
        pnlBody.Enabled = False
        btnExport.Enabled = False
        btnClose.Enabled = False
        btnCancelWork.Enabled = True
        prgExport.Position = 0
        lblStatus.Text = "WebP書き出しを開始しています..."

        ' A Progress created on the UI thread posts its callbacks back to that thread, which is
        ' why the lambda can touch the controls directly.
        Dim progress = New Progress(Of OperationProgressInfo)(
            Sub(info)
                prgExport.Position = info.Percentage
                lblStatus.Text = info.Message
            End Sub)

        Try
            Dim summary = Await _exportService.ExportToWebpAsync(_sourcePaths, options, progress, _workCts.Token)
            LastSummary = summary
            _totalSucceededCount += summary.SucceededCount

            Dim resultMessage As New StringBuilder()
            If summary.WasCanceled Then
                resultMessage.AppendLine("処理を途中でキャンセルしました。")
            Else
                resultMessage.AppendLine("WebP別名書き出しが完了しました。")
            End If

            resultMessage.AppendFormat(CultureInfo.InvariantCulture, "成功: {0}件 ／ スキップ: {1}件 ／ 失敗: {2}件", summary.SucceededCount, summary.SkippedCount, summary.FailedCount)
            resultMessage.AppendLine()

            If summary.SucceededCount > 0 AndAlso summary.TotalSourceBytes > 0 Then
                ' Multiplying by 100.0 makes this Double division. For example, 1000 source bytes
                ' and 400 output bytes give 60, shown as a 60% reduction. An output of 1200 gives
                ' -20, shown through Math.Abs as a 20% increase.
                Dim ratio = ((summary.TotalSourceBytes - summary.TotalOutputBytes) * 100.0) / summary.TotalSourceBytes
                resultMessage.AppendFormat(CultureInfo.InvariantCulture, "容量変化: {0} → {1}（{2:0.#}% {3}）",
                    AssetItem.FormatByteSize(summary.TotalSourceBytes),
                    AssetItem.FormatByteSize(summary.TotalOutputBytes),
                    Math.Abs(ratio),
                    If(ratio >= 0, "削減", "増加"))
                resultMessage.AppendLine()
            End If

            If summary.ErrorMessages.Count > 0 Then
                resultMessage.AppendLine()
                resultMessage.AppendLine("【エラー詳細（先頭5件）】")
                ' Only the first five errors are listed, to keep the message box short.
                For Each errLine In summary.ErrorMessages.Take(5)
                    resultMessage.AppendLine("・" & errLine)
                Next
            End If

            lblStatus.Text = String.Format(CultureInfo.InvariantCulture, "完了: 成功 {0}件 / 失敗 {1}件", summary.SucceededCount, summary.FailedCount)
            XtraMessageBox.Show(Me, resultMessage.ToString().Trim(), "WebP書き出し結果", MessageBoxButtons.OK, If(summary.FailedCount > 0, MessageBoxIcon.Warning, MessageBoxIcon.Information))

            If summary.SucceededCount > 0 Then
                ' A modal form may close as soon as DialogResult is set, so the busy state is
                ' cleared first; otherwise the closing handler would ask to stop a finished export.
                _isBusy = False
                Me.DialogResult = DialogResult.OK
            End If

        Catch ex As Exception
            ' On an exception LastSummary and the total keep their earlier values, and the Finally
            ' block still restores the form.
            XtraMessageBox.Show(Me, "書き出し処理でエラーが発生しました: " & ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            _isBusy = False
            If _workCts IsNot Nothing Then
                _workCts.Dispose()
                _workCts = Nothing
            End If
            pnlBody.Enabled = True
            btnCancelWork.Enabled = False
            btnClose.Enabled = True
            SyncControlStates()

            If _closeAfterWork Then
                _closeAfterWork = False
                ' If DialogResult is already OK, the modal form is closing on its own, so Close is
                ' called only when nothing has started a close yet.
                If Not Me.IsDisposed AndAlso Me.DialogResult = DialogResult.None Then
                    Me.Close()
                End If
            End If
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Goes through FormClosing, so closing during an export still asks first.
        Me.Close()
    End Sub
End Class
