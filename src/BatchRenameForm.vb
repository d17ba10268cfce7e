' Provides a dialog that renames a set of asset files in bulk from user-defined rules, shows a
' live preview, and can undo the last run. Each rule control change rebuilds the options from the
' editors and asks BatchRenameService for a preview list, which is bound to the grid and
' summarised in a label. Executing or undoing runs asynchronously against the service with a
' cancellation token and a progress reporter. SetBusyState gates the UI while that runs.
' Afterwards the form's own copies of the items are remapped to their new paths, so the next
' preview starts from what is on disk.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports WebAssetVault.Models
Imports WebAssetVault.Services

''' <summary>
''' HasModifiedFiles tells the caller whether any rename or undo succeeded, and btnClose turns it
''' into the DialogResult.
''' </summary>
Public Class BatchRenameForm
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Fields"

    Private ReadOnly _renameService As BatchRenameService
    Private ReadOnly _storage As LibraryStorageService
    Private ReadOnly _thumbnailService As IThumbnailService
    ''' <summary>
    ''' Detached copies of the caller's items. Path remapping after a run changes only these copies,
    ''' never the caller's objects.
    ''' </summary>
    Private ReadOnly _workingItems As New List(Of AssetItem)()
    ''' <summary>
    ''' Replaced on every RebuildPreview and used directly as the grid's data source. Execute passes
    ''' this same list to the service, so what runs is exactly what was last previewed.
    ''' </summary>
    Private _previewItems As New List(Of RenamePreviewItem)()
    ''' <summary>
    ''' Not Nothing only while an execute or undo is running. Both the cancel button and FormClosing
    ''' check it before cancelling.
    ''' </summary>
    Private _workCts As Threading.CancellationTokenSource = Nothing
    Private _isBusy As Boolean = False
    ''' <summary>
    ''' While True, RebuildPreview returns at once, so a batch of control changes produces a single
    ''' rebuild at the end.
    ''' </summary>
    Private _suppressPreview As Boolean = False
    ''' <summary>
    ''' Set when the user confirms closing during a run. The close is then deferred until the work's
    ''' Finally block has rolled back and cleared the busy state.
    ''' </summary>
    Private _closeAfterWork As Boolean = False
#End Region

    Property HasModifiedFiles As Boolean = False

#Region "Constructor"

    ''' <summary>
    ''' Designer-only constructor: _renameService stays Nothing, so RebuildPreview and
    ''' UpdateUndoButtonState short-circuit.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Services.AppIconHelper.ApplyFormIcon(Me)
        ApplySvgIcons()
    End Sub

    Public Sub New(targetItems As IEnumerable(Of AssetItem),
                   renameService As BatchRenameService,
                   storage As LibraryStorageService,
                   thumbnailService As IThumbnailService)
        InitializeComponent()
        Services.AppIconHelper.ApplyFormIcon(Me)

        ' Falls back to a fresh service when none is given. Undo state lives on the service
        ' instance (CanUndo), so passing a shared one lets it span several openings of the form.
        _renameService = If(renameService, New BatchRenameService())
        _storage = storage
        _thumbnailService = thumbnailService

        ' A Nothing sequence simply leaves the form with no items; the preview then reports zero
        ' targets and Execute stays disabled.
        If targetItems IsNot Nothing Then
            For Each item As AssetItem In targetItems
                ' Only these five fields are copied, enough for preview and rename; any other
                ' AssetItem data is not carried over.
                _workingItems.Add(New AssetItem() With {
                    .FilePath = item.FilePath,
                    .FileName = item.FileName,
                    .DirectoryPath = item.DirectoryPath,
                    .Extension = item.Extension,
                    .LastWriteTimeUtc = item.LastWriteTimeUtc
                })
            Next
        End If

        ApplySvgIcons()
    End Sub

#End Region

#Region "Private - Icons"

    Private Sub ApplySvgIcons()
        btnApplySeoPreset.ImageOptions.SvgImage = SvgIconProvider.GetIcon("seo_white")
        btnApplySeoPreset.ImageOptions.SvgImageSize = New Size(15, 15)
        btnApplySeoPreset.ImageOptions.SvgImageColorizationMode = CType(3, DevExpress.Utils.SvgImageColorizationMode)
        btnApplySeoPreset.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter

        btnResetRules.ImageOptions.SvgImage = SvgIconProvider.GetIcon("refresh")
        btnResetRules.ImageOptions.SvgImageSize = New Size(14, 14)
        btnResetRules.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        btnResetRules.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter

        btnUndoLast.ImageOptions.SvgImage = SvgIconProvider.GetIcon("undo")
        btnUndoLast.ImageOptions.SvgImageSize = New Size(16, 16)
        btnUndoLast.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        btnUndoLast.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter

        btnExecuteRename.ImageOptions.SvgImage = SvgIconProvider.GetIcon("rename_white")
        btnExecuteRename.ImageOptions.SvgImageSize = New Size(16, 16)
        btnExecuteRename.ImageOptions.SvgImageColorizationMode = CType(3, DevExpress.Utils.SvgImageColorizationMode)
        btnExecuteRename.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter

        btnCancelWork.ImageOptions.SvgImage = SvgIconProvider.GetIcon("cancel")
        btnCancelWork.ImageOptions.SvgImageSize = New Size(15, 15)
        btnCancelWork.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        btnCancelWork.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter

        bbiPreviewCopyOldName.ImageOptions.SvgImage = SvgIconProvider.GetIcon("copy_path")
        bbiPreviewCopyOldName.ImageOptions.SvgImageSize = New Size(16, 16)
        bbiPreviewCopyOldName.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default

        bbiPreviewCopyNewName.ImageOptions.SvgImage = SvgIconProvider.GetIcon("copy_path")
        bbiPreviewCopyNewName.ImageOptions.SvgImageSize = New Size(16, 16)
        bbiPreviewCopyNewName.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default

        bbiPreviewCopyPath.ImageOptions.SvgImage = SvgIconProvider.GetIcon("copy_path")
        bbiPreviewCopyPath.ImageOptions.SvgImageSize = New Size(16, 16)
        bbiPreviewCopyPath.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default

        bbiPreviewOpenExplorer.ImageOptions.SvgImage = SvgIconProvider.GetIcon("folder_open")
        bbiPreviewOpenExplorer.ImageOptions.SvgImageSize = New Size(16, 16)
        bbiPreviewOpenExplorer.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
    End Sub

#End Region

#Region "Private - Initialize"

    ''' <summary>
    ''' Order matters: sequence editors are enabled first, the undo button reflects the service's
    ''' current history, and only then is the first preview built from the initial control values.
    ''' </summary>
    Private Sub BatchRenameForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Services.FormLocationHelper.ApplyChildFormLocation(Me, Me.Owner, 80)

        SyncSequenceControlStates()
        UpdateUndoButtonState()
        RebuildPreview()
    End Sub

    ''' <summary>
    ''' When idle, closing proceeds normally. During a run the close is always cancelled here:
    ''' either the user declines, or the work is cancelled and the close replays from
    ''' CloseIfPendingAfterWork once rollback finishes.
    ''' </summary>
    Private Sub BatchRenameForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Not _isBusy Then Return

        ' A second close attempt while a deferred close is already pending is swallowed without
        ' asking again.
        If _closeAfterWork Then
            e.Cancel = True
            Return
        End If

        If XtraMessageBox.Show(
            Me,
            "リネーム処理を実行中です。中断して閉じますか？" & Environment.NewLine &
            "（変更途中のファイル名を元に戻してから閉じます）",
            "確認",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Question) <> DialogResult.Yes Then
            e.Cancel = True
        Else
            ' The Cancel call only signals the token. The running task rolls back, and its Finally
            ' block later clears _isBusy and calls CloseIfPendingAfterWork.
            If _isBusy Then
                _closeAfterWork = True
                e.Cancel = True
                If _workCts IsNot Nothing AndAlso Not _workCts.IsCancellationRequested Then
                    _workCts.Cancel()
                End If
                btnCancelWork.Enabled = False
                lblProgressStatus.Text = "中断しています（元に戻してから閉じます）..."
            End If
        End If
    End Sub

    ''' <summary>
    ''' The flag is cleared before calling Close. By then SetBusyState(False) has reset _isBusy, so
    ''' FormClosing lets the close through instead of cancelling it again.
    ''' </summary>
    Private Sub CloseIfPendingAfterWork()
        If _closeAfterWork Then
            _closeAfterWork = False
            If Not Me.IsDisposed AndAlso Me.DialogResult = DialogResult.None Then
                Me.Close()
            End If
        End If
    End Sub

#End Region

#Region "Private - Preview"

    ''' <summary>
    ''' Maps combo indexes to enums: sequence position 1 means Prefix, 2 means ReplaceBaseName, and
    ''' anything else (including -1 with nothing selected) means Suffix. Sort index 1 is
    ''' FileNameAsc, 2 is LastWriteTimeAsc, and otherwise CurrentOrder. Null editor texts become
    ''' empty strings, and StepNumber is always 1 because no editor exposes it.
    ''' </summary>
    Private Function BuildCurrentRuleOptions() As RenameRuleOptions
        Dim seqPosition As SequencePosition = SequencePosition.Suffix
        Select Case cmbSequencePosition.SelectedIndex
            Case 1
                seqPosition = SequencePosition.Prefix
            Case 2
                seqPosition = SequencePosition.ReplaceBaseName
            Case Else
                seqPosition = SequencePosition.Suffix
        End Select

        Dim sortOrder As RenameSortOrder = RenameSortOrder.CurrentOrder
        Select Case cmbSortOrder.SelectedIndex
            Case 1
                sortOrder = RenameSortOrder.FileNameAsc
            Case 2
                sortOrder = RenameSortOrder.LastWriteTimeAsc
            Case Else
                sortOrder = RenameSortOrder.CurrentOrder
        End Select

        Return New RenameRuleOptions() With {
            .SearchText = If(txtSearch.Text, String.Empty),
            .ReplaceText = If(txtReplace.Text, String.Empty),
            .IgnoreCase = chkIgnoreCase.Checked,
            .ReplaceSpaceWithHyphen = chkSpaceToHyphen.Checked,
            .CollapseHyphens = chkCollapseHyphens.Checked,
            .ToLowerCase = chkToLowerCase.Checked,
            .NormalizeFullWidthAlnum = chkNormalizeFullWidth.Checked,
            .Prefix = If(txtPrefix.Text, String.Empty),
            .Suffix = If(txtSuffix.Text, String.Empty),
            .EnableSequence = chkEnableSequence.Checked,
            .SequencePosition = seqPosition,
            .StartNumber = CInt(spnStartNumber.Value),
            .StepNumber = 1,
            .ZeroPadDigits = CInt(spnZeroPadDigits.Value),
            .SequenceSeparator = If(txtSequenceSeparator.Text, String.Empty),
            .SortOrder = sortOrder,
            .AutoResolveConflicts = chkAutoResolveConflicts.Checked
        }
    End Function

    ''' <summary>
    ''' Recomputes the whole preview from scratch rather than patching rows. Example: 10 items where
    ''' 7 change, 2 of them auto-resolved duplicates, and 0 errors give "7 / 2 / 0". The label turns
    ''' amber and Execute is enabled. Any error turns the label red and disables Execute.
    ''' </summary>
    Private Sub RebuildPreview()
        If _suppressPreview Then Return
        If _renameService Is Nothing Then Return

        Dim options As RenameRuleOptions = BuildCurrentRuleOptions()
        _previewItems = _renameService.BuildPreview(_workingItems, options)

        grdPreview.DataSource = _previewItems
        gvPreview.RefreshData()

        Dim totalCount As Integer = _previewItems.Count
        ' Error rows are excluded here, so a row that would change but failed validation is not
        ' counted as pending.
        Dim changedCount As Integer = _previewItems.Where(Function(x As RenamePreviewItem) x.IsChanged AndAlso x.Status <> RenameItemStatus.Error).Count()
        Dim conflictFixCount As Integer = _previewItems.Where(Function(x As RenamePreviewItem) x.Status = RenameItemStatus.AutoResolvedConflict).Count()
        Dim errorCount As Integer = _previewItems.Where(Function(x As RenamePreviewItem) x.Status = RenameItemStatus.Error).Count()

        lblPreviewSummary.Text =
            String.Format(Globalization.CultureInfo.InvariantCulture,
                          "対象: {0}件 ／ 変更予定: {1}件 ／ 重複自動回避: {2}件 ／ エラー: {3}件",
                          totalCount,
                          changedCount,
                          conflictFixCount,
                          errorCount)

        If errorCount > 0 Then
            lblPreviewSummary.Appearance.ForeColor = Color.FromArgb(185, 28, 28)
        ElseIf conflictFixCount > 0 Then
            lblPreviewSummary.Appearance.ForeColor = Color.FromArgb(180, 83, 9)
        Else
            lblPreviewSummary.Appearance.ForeColor = Color.FromArgb(27, 58, 92)
        End If

        ' Execute needs the form idle, at least one real change, and zero errors. Reads _isBusy,
        ' so SetBusyState must assign it before calling this method.
        btnExecuteRename.Enabled = (Not _isBusy) AndAlso (changedCount > 0) AndAlso (errorCount = 0)
    End Sub

    ''' <summary>
    ''' The five sequence-related editors follow the sequence checkbox. Their values are still read
    ''' into the options even while disabled.
    ''' </summary>
    Private Sub SyncSequenceControlStates()
        Dim enabled As Boolean = chkEnableSequence.Checked
        cmbSequencePosition.Enabled = enabled
        spnStartNumber.Enabled = enabled
        spnZeroPadDigits.Enabled = enabled
        txtSequenceSeparator.Enabled = enabled
        cmbSortOrder.Enabled = enabled
    End Sub

    ''' <summary>
    ''' The button caption shows the service's description of the pending undo, and falls back to a
    ''' generic caption when there is nothing to undo.
    ''' </summary>
    Private Sub UpdateUndoButtonState()
        If _renameService Is Nothing Then
            btnUndoLast.Enabled = False
            Return
        End If

        btnUndoLast.Enabled = (Not _isBusy) AndAlso _renameService.CanUndo
        If _renameService.CanUndo Then
            btnUndoLast.Text = "元に戻す: " & _renameService.PeekUndoDescription()
        Else
            btnUndoLast.Text = "直前のリネームを元に戻す"
        End If
    End Sub

    ''' <summary>
    ''' Assigns _isBusy first because UpdateUndoButtonState and RebuildPreview read it to decide
    ''' what to re-enable. Going idle resets the progress bar and re-derives both button states.
    ''' Going busy simply disables them.
    ''' </summary>
    Private Sub SetBusyState(busy As Boolean, statusText As String)
        _isBusy = busy
        pnlSettingsScroll.Enabled = Not busy
        btnCancelWork.Enabled = busy
        btnClose.Enabled = Not busy
        lblProgressStatus.Text = statusText

        If Not busy Then
            prgRename.Position = 0
            UpdateUndoButtonState()
            RebuildPreview()
        Else
            btnExecuteRename.Enabled = False
            btnUndoLast.Enabled = False
        End If
    End Sub

#End Region

#Region "Private - Rule Changed"

    ''' <summary>
    ''' Every rule editor except the sequence checkbox funnels into one rebuild.
    ''' </summary>
    Private Sub RuleControlChanged(sender As Object, e As EventArgs) Handles txtSearch.EditValueChanged, txtReplace.EditValueChanged, chkIgnoreCase.CheckedChanged, chkSpaceToHyphen.CheckedChanged, chkCollapseHyphens.CheckedChanged, chkToLowerCase.CheckedChanged, chkNormalizeFullWidth.CheckedChanged, txtPrefix.EditValueChanged, txtSuffix.EditValueChanged, cmbSequencePosition.SelectedIndexChanged, spnStartNumber.EditValueChanged, spnZeroPadDigits.EditValueChanged, txtSequenceSeparator.EditValueChanged, cmbSortOrder.SelectedIndexChanged, chkAutoResolveConflicts.CheckedChanged
        RebuildPreview()
    End Sub

    ''' <summary>
    ''' Also toggles the dependent sequence editors before rebuilding, so disabled controls and
    ''' preview agree.
    ''' </summary>
    Private Sub chkEnableSequence_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableSequence.CheckedChanged
        SyncSequenceControlStates()
        RebuildPreview()
    End Sub

    ''' <summary>
    ''' Suppression turns four CheckedChanged events into one rebuild. The Finally block ensures the
    ''' flag is cleared even if a setter throws, otherwise the preview would freeze.
    ''' </summary>
    Private Sub btnApplySeoPreset_Click(sender As Object, e As EventArgs) Handles btnApplySeoPreset.Click
        _suppressPreview = True
        Try
            chkSpaceToHyphen.Checked = True
            chkCollapseHyphens.Checked = True
            chkToLowerCase.Checked = True
            chkNormalizeFullWidth.Checked = True
        Finally
            _suppressPreview = False
        End Try
        RebuildPreview()
    End Sub

    ''' <summary>
    ''' Restores the default rules under suppression. SyncSequenceControlStates runs explicitly
    ''' afterwards because the sequence checkbox handler fires only if its value actually changed.
    ''' </summary>
    Private Sub btnResetRules_Click(sender As Object, e As EventArgs) Handles btnResetRules.Click
        _suppressPreview = True
        Try
            txtSearch.Text = String.Empty
            txtReplace.Text = String.Empty
            chkIgnoreCase.Checked = True
            chkSpaceToHyphen.Checked = False
            chkCollapseHyphens.Checked = False
            chkToLowerCase.Checked = False
            chkNormalizeFullWidth.Checked = False
            txtPrefix.Text = String.Empty
            txtSuffix.Text = String.Empty
            chkEnableSequence.Checked = False
            cmbSequencePosition.SelectedIndex = 0
            spnStartNumber.Value = 1D
            spnZeroPadDigits.Value = 2D
            txtSequenceSeparator.Text = "-"
            cmbSortOrder.SelectedIndex = 0
            chkAutoResolveConflicts.Checked = True
        Finally
            _suppressPreview = False
        End Try
        SyncSequenceControlStates()
        RebuildPreview()
    End Sub

#End Region

#Region "Private - Work Button"

    ''' <summary>
    ''' Only signals cancellation; the running work rolls back and resets the UI itself in its
    ''' Finally block.
    ''' </summary>
    Private Sub btnCancelWork_Click(sender As Object, e As EventArgs) Handles btnCancelWork.Click
        If _workCts IsNot Nothing AndAlso Not _workCts.IsCancellationRequested Then
            _workCts.Cancel()
            btnCancelWork.Enabled = False
            lblProgressStatus.Text = "キャンセル要求を送信しました（ロールバック中）..."
        End If
    End Sub

    ''' <summary>
    ''' Async Sub because it is an event handler. Any exception is caught below, since nothing else
    ''' would observe it.
    ''' </summary>
    Private Async Sub btnExecuteRename_Click(sender As Object, e As EventArgs) Handles btnExecuteRename.Click
        If _isBusy Then Return
        If _previewItems Is Nothing OrElse _previewItems.Count = 0 Then Return

        ' Unlike the summary count, this includes error rows; Execute is enabled only when there
        ' are none.
        Dim changedCount As Integer = _previewItems.Where(Function(x As RenamePreviewItem) x.IsChanged).Count()

        If changedCount = 0 OrElse
           XtraMessageBox.Show(
               Me,
               String.Format(Globalization.CultureInfo.InvariantCulture,
                             "{0}件のファイル名を一括変更します。よろしいですか？" & Environment.NewLine &
                             "（実行後も「元に戻す」で復元できます）",
                             changedCount),
               "一括リネームの実行確認",
               MessageBoxButtons.YesNo,
               MessageBoxIcon.Question) <> DialogResult.Yes Then
            Return
        End If

        ' A new token source for each run, disposed and cleared in Finally, so cancel attempts
        ' after completion find Nothing.
        _workCts = New Threading.CancellationTokenSource()
        SetBusyState(True, "一括リネームを実行しています...")
        prgRename.Position = 0

        ' Progress(Of T) created on the UI thread posts callbacks back to it, so the control
        ' updates inside the lambda are safe from the background work.
        Dim progress As New Progress(Of OperationProgressInfo)(
            Sub(info)
                prgRename.Position = info.Percentage
                lblProgressStatus.Text = info.Message
            End Sub)

        Try
            Dim result As RenameExecutionResult =
                Await _renameService.ExecuteRenameAsync(_previewItems, _storage, _thumbnailService, progress, _workCts.Token)

            If result.Success Then
                HasModifiedFiles = True
                If result.Transaction IsNot Nothing Then
                    ' Forward mapping from old to new paths keeps _workingItems pointing at the
                    ' renamed files, so the next preview starts from the new names.
                    ApplyTransactionToWorkingItems(result.Transaction.Pairs, False)
                End If

                lblProgressStatus.Text = String.Format(Globalization.CultureInfo.InvariantCulture, "完了: {0}件のファイル名を変更しました。", result.RenamedCount)

                XtraMessageBox.Show(
                    Me,
                    String.Format(Globalization.CultureInfo.InvariantCulture, "{0}件のファイル名を変更しました。" & Environment.NewLine & "元に戻したい場合は「元に戻す」を押してください。", result.RenamedCount),
                    "一括リネーム完了",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information)
            Else
                ' A non-success result covers both user cancellation (warning icon) and failures
                ' (error icon); the service supplies the message.
                XtraMessageBox.Show(Me, result.ErrorMessage, "一括リネーム中断", MessageBoxButtons.OK, If(result.WasCanceled, MessageBoxIcon.Warning, MessageBoxIcon.Error))
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, "一括リネームの実行中にエラーが発生しました: " & ex.Message, "一括リネームエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If _workCts IsNot Nothing Then
                _workCts.Dispose()
                _workCts = Nothing
            End If
            ' Passes the current label text so the completion or error status stays visible while
            ' busy mode is cleared. This must precede CloseIfPendingAfterWork so a deferred close
            ' is not blocked.
            SetBusyState(False, lblProgressStatus.Text)
            CloseIfPendingAfterWork()
        End Try
    End Sub

#End Region

#Region "Private - Undo Button"

    ''' <summary>
    ''' Mirrors Execute, but asks the service to reverse its most recent recorded run instead of
    ''' using the preview list.
    ''' </summary>
    Private Async Sub btnUndoLast_Click(sender As Object, e As EventArgs) Handles btnUndoLast.Click
        If _isBusy Then Return
        If Not _renameService.CanUndo Then Return

        If XtraMessageBox.Show(
            Me,
            "直前に実行した一括リネームを元のファイル名へ戻しますか？",
            "元に戻す操作の確認",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Question) <> DialogResult.Yes Then
            Return
        End If

        _workCts = New Threading.CancellationTokenSource()
        SetBusyState(True, "元のファイル名へ復元しています...")

        Dim progress As New Progress(Of OperationProgressInfo)(
            Sub(info)
                prgRename.Position = info.Percentage
                lblProgressStatus.Text = info.Message
            End Sub)

        Try
            Dim result As RenameExecutionResult =
                Await _renameService.UndoLastAsync(_storage, _thumbnailService, progress, _workCts.Token)

            If result.Success Then
                HasModifiedFiles = True
                If result.Transaction IsNot Nothing Then
                    ' Maps new paths back to old ones, then drops items whose file no longer
                    ' exists at the restored path.
                    ApplyTransactionToWorkingItems(result.Transaction.Pairs, True)
                    _workingItems.RemoveAll(Function(x As AssetItem) Not IO.File.Exists(x.FilePath))
                Else
                    ' Without a transaction there is nothing to remap, so the working set is
                    ' rebuilt by rescanning the directories the items were in.
                    RefreshWorkingItemsFromDisk()
                End If

                lblProgressStatus.Text = String.Format(Globalization.CultureInfo.InvariantCulture, "復元完了: {0}件を元のファイル名に戻しました。", result.RenamedCount)

                XtraMessageBox.Show(
                    Me,
                    String.Format(Globalization.CultureInfo.InvariantCulture, "{0}件のファイル名を元に戻しました。", result.RenamedCount),
                    "元に戻しました",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information)
            Else
                XtraMessageBox.Show(Me, result.ErrorMessage, "元に戻せませんでした", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            XtraMessageBox.Show(Me, "元に戻す処理でエラーが発生しました: " & ex.Message, "元に戻せませんでした", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If _workCts IsNot Nothing Then
                _workCts.Dispose()
                _workCts = Nothing
            End If
            SetBusyState(False, lblProgressStatus.Text)
            CloseIfPendingAfterWork()
        End Try
    End Sub

#End Region

#Region "Private - Close"

    ''' <summary>
    ''' OK signals the caller that files changed and its view needs refreshing; Cancel means nothing
    ''' was touched.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.DialogResult = If(HasModifiedFiles, DialogResult.OK, DialogResult.Cancel)
        Me.Close()
    End Sub

#End Region

#Region "Private - Working Items"

    ''' <summary>
    ''' Builds a lookup keyed by the normalised source path, compared case-insensitively; if two
    ''' pairs share a key, the later one wins. Example: the pair OldPath "img\Photo One.PNG",
    ''' NewPath "img\photo-one.png", applied forward, moves the matching item to "photo-one.png"
    ''' with Extension ".png". With reverse, the key is the new path and the value the old one.
    ''' </summary>
    Private Sub ApplyTransactionToWorkingItems(pairs As List(Of RenamePair), reverse As Boolean)
        Dim map As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each pair As RenamePair In pairs
            If reverse Then
                map(LibraryStorageService.NormalizePathKey(pair.NewPath)) = pair.OldPath
            Else
                map(LibraryStorageService.NormalizePathKey(pair.OldPath)) = pair.NewPath
            End If
        Next

        For Each item As AssetItem In _workingItems
            Dim mapped As String = Nothing
            If map.TryGetValue(LibraryStorageService.NormalizePathKey(item.FilePath), mapped) Then
                item.FilePath = mapped
                item.FileName = IO.Path.GetFileName(mapped)
                ' The extension is always stored lower-cased, whatever case the new path uses.
                item.Extension = IO.Path.GetExtension(mapped).ToLowerInvariant()
                ' Keeps the previous directory when GetDirectoryName returns Nothing, as it does
                ' for a root path.
                item.DirectoryPath = If(IO.Path.GetDirectoryName(mapped), item.DirectoryPath)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rescans only the top level of each distinct directory, without recursion, and skips
    ''' directories that no longer exist. Every file the scanner accepts is taken, so the working
    ''' set can grow beyond the original selection to every asset in those folders.
    ''' </summary>
    Private Sub RefreshWorkingItemsFromDisk()
        Dim directories As List(Of String) = _workingItems.Select(Function(x As AssetItem) x.DirectoryPath).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
        Dim scanner As New AssetScannerService()
        Dim refreshed As New List(Of AssetItem)()

        For Each directoryPath As String In directories
            If Not IO.Directory.Exists(directoryPath) Then
                Continue For
            End If

            For Each filePath As String In IO.Directory.EnumerateFiles(directoryPath, "*", IO.SearchOption.TopDirectoryOnly)
                Dim item As AssetItem = scanner.CreateAssetItemFromPath(filePath, _storage)
                If item IsNot Nothing Then
                    refreshed.Add(item)
                End If
            Next
        Next

        _workingItems.Clear()
        _workingItems.AddRange(refreshed)
    End Sub

#End Region

#Region "Private - Preview Grid"

    ''' <summary>
    ''' Colours each cell by its row's status. Errors tint the whole row red. Auto-resolved
    ''' conflicts tint it amber with the new name and status in bold. Ready rows tint light teal
    ''' with a blue new name and teal status. Any other status only greys the status and message
    ''' text.
    ''' </summary>
    Private Sub gvPreview_RowCellStyle(sender As Object, e As RowCellStyleEventArgs) Handles gvPreview.RowCellStyle
        Dim item As RenamePreviewItem = TryCast(gvPreview.GetRow(e.RowHandle), RenamePreviewItem)
        If item Is Nothing Then
            Return
        End If

        Select Case item.Status
            Case RenameItemStatus.Error
                e.Appearance.BackColor = Color.FromArgb(254, 242, 242)
                e.Appearance.ForeColor = Color.FromArgb(185, 28, 28)
            Case RenameItemStatus.AutoResolvedConflict
                e.Appearance.BackColor = Color.FromArgb(255, 251, 235)
                If e.Column Is colNewName OrElse e.Column Is colStatus Then
                    e.Appearance.ForeColor = Color.FromArgb(180, 83, 9)
                    e.Appearance.FontStyleDelta = FontStyle.Bold
                End If
            Case RenameItemStatus.Ready
                e.Appearance.BackColor = Color.FromArgb(238, 246, 246)
                If e.Column Is colNewName Then
                    e.Appearance.ForeColor = Color.FromArgb(43, 91, 158)
                    e.Appearance.FontStyleDelta = FontStyle.Bold
                ElseIf e.Column Is colStatus Then
                    e.Appearance.ForeColor = Color.FromArgb(45, 125, 123)
                    e.Appearance.FontStyleDelta = FontStyle.Bold
                End If
            Case Else
                If e.Column Is colStatus OrElse e.Column Is colMessage Then
                    e.Appearance.ForeColor = Color.FromArgb(100, 116, 139)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Right-clicking focuses the row under the cursor first, because the menu item handlers act on
    ''' the focused row rather than on the click position.
    ''' </summary>
    Private Sub gvPreview_MouseDown(sender As Object, e As MouseEventArgs) Handles gvPreview.MouseDown
        If e.Button <> MouseButtons.Right Then Return

        Dim hitInfo As GridHitInfo = gvPreview.CalcHitInfo(e.Location)
        ' Negative handles are group or special rows, which have no RenamePreviewItem behind them.
        If Not hitInfo.InRow OrElse hitInfo.RowHandle < 0 Then Return

        gvPreview.FocusedRowHandle = hitInfo.RowHandle

        Dim item As RenamePreviewItem = TryCast(gvPreview.GetRow(hitInfo.RowHandle), RenamePreviewItem)
        If item Is Nothing Then Return

        bbiPreviewCopyOldName.Enabled = Not String.IsNullOrEmpty(item.OriginalFileName)
        bbiPreviewCopyNewName.Enabled = Not String.IsNullOrEmpty(item.NewFileName)
        bbiPreviewCopyPath.Enabled = Not String.IsNullOrEmpty(item.OriginalPath)
        ' Opening the folder depends on the file existing now, not just on the path being
        ' non-empty, since it may have been renamed or removed.
        bbiPreviewOpenExplorer.Enabled = IO.File.Exists(item.OriginalPath)

        pmPreview.ShowPopup(Control.MousePosition)
    End Sub

    ''' <summary>
    ''' The status line changes only when the clipboard helper reports success.
    ''' </summary>
    Private Sub bbiPreviewCopyOldName_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiPreviewCopyOldName.ItemClick
        Dim item As RenamePreviewItem = TryCast(gvPreview.GetFocusedRow(), RenamePreviewItem)
        If item IsNot Nothing AndAlso WebMarkupHelper.CopyTextToClipboard(item.OriginalFileName) Then
            lblProgressStatus.Text = "変更前ファイル名をコピーしました: " & item.OriginalFileName
        End If
    End Sub

    Private Sub bbiPreviewCopyNewName_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiPreviewCopyNewName.ItemClick
        Dim item As RenamePreviewItem = TryCast(gvPreview.GetFocusedRow(), RenamePreviewItem)
        If item IsNot Nothing AndAlso WebMarkupHelper.CopyTextToClipboard(item.NewFileName) Then
            lblProgressStatus.Text = "変更後ファイル名をコピーしました: " & item.NewFileName
        End If
    End Sub

    ''' <summary>
    ''' Copies the full original path, not the name. The status text omits the path itself.
    ''' </summary>
    Private Sub bbiPreviewCopyPath_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiPreviewCopyPath.ItemClick
        Dim item As RenamePreviewItem = TryCast(gvPreview.GetFocusedRow(), RenamePreviewItem)
        If item IsNot Nothing AndAlso WebMarkupHelper.CopyTextToClipboard(item.OriginalPath) Then
            lblProgressStatus.Text = "ファイルパスをコピーしました"
        End If
    End Sub

    ''' <summary>
    ''' Uses the original path, so after a rename the preview must have been rebuilt for this to
    ''' point at an existing file.
    ''' </summary>
    Private Sub bbiPreviewOpenExplorer_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiPreviewOpenExplorer.ItemClick
        Dim item As RenamePreviewItem = TryCast(gvPreview.GetFocusedRow(), RenamePreviewItem)
        If item IsNot Nothing Then
            WebMarkupHelper.OpenInExplorerSelect(item.OriginalPath)
        End If
    End Sub

#End Region

End Class
