' Shows the inbox folder and the two transfer modes from the storage config when the form loads,
' and measures the thumbnail disk cache on a background task. The user can browse to or open the
' inbox folder and clear the cache after confirming. OK checks the inbox path, creates the folder
' if the user agrees, and saves the config. The _isClearingCache flag blocks a second clear,
' blocks user closing and keeps the clear button disabled, while _lastCacheFileCount decides when
' that button is enabled again. After the dialog closes, the caller reads HasInboxChanged,
' HasClearedCache and LastClearedCacheFileCount.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports WebAssetVault.Models
Imports WebAssetVault.Services

''' <summary>
''' アプリケーションの詳細設定ダイアログ。インボックスフォルダの指定と
''' サムネイルキャッシュの状態・手動クリア操作を提供します。
''' </summary>
Partial Public Class SettingsDialog
    Inherits XtraForm

#Region "Fields"

    ''' <summary>
    ''' アプリケーション構成情報とパス管理を担う
    ''' </summary>
    Private ReadOnly _storage As LibraryStorageService

    ''' <summary>
    ''' ディスクキャッシュのサイズ計測と削除に使う
    ''' </summary>
    Private ReadOnly _thumbnailService As IThumbnailService

    ''' <summary>
    ''' ダイアログを開いた時点の未整理インボックスパス（変更検知用）
    ''' </summary>
    Private _initialInboxPath As String = String.Empty

    ''' <summary>
    ''' キャッシュ削除の実行中かどうか（二重実行の防止に使う）
    ''' </summary>
    Private _isClearingCache As Boolean = False

    ''' <summary>
    ''' 直前に計測したキャッシュファイル数（削除ボタンの有効制御に使う）
    ''' </summary>
    Private _lastCacheFileCount As Integer = 0

#End Region

#Region "Properties"

    ''' <summary>
    ''' ダイアログ中にインボックスフォルダパスが変更されたか
    ''' （変更された場合のみ呼び出し元でインポート確認ダイアログを表示する）
    ''' </summary>
    Public Property HasInboxChanged As Boolean = False

    ''' <summary>
    ''' ダイアログ中にキャッシュ削除を実行したか
    ''' （変更された場合に呼び出し元でウォッチャーを再起動する）
    ''' </summary>
    Public Property HasClearedCache As Boolean = False

    ''' <summary>
    ''' キャッシュ削除で削除したファイル数の合計（情報表示用）
    ''' </summary>
    Public Property LastClearedCacheFileCount As Integer = 0

#End Region

#Region "Constructors"

    ''' <summary>
    ''' 既定のコンストラクタ（デザイナー整合）
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' This constructor leaves both services Nothing, so Load shows an empty inbox path and a
        ' zero cache, the clear button stays disabled, and OK closes without saving anything.
        AppIconHelper.ApplyFormIcon(Me)
        ApplySvgIcons()
    End Sub

    ''' <summary>
    ''' 依存関係を注入するコンストラクタ
    ''' </summary>
    ''' <param name="storage">アプリケーション構成情報とパス管理を担う</param>
    ''' <param name="thumbnailService">ディスクキャッシュのサイズ計測と削除に使う</param>
    Public Sub New(storage As LibraryStorageService, thumbnailService As IThumbnailService)
        InitializeComponent()
        AppIconHelper.ApplyFormIcon(Me)

        ' The ReadOnly fields can only be assigned here, and neither argument is checked, so
        ' passing Nothing gives the same null-guarded behaviour as the parameterless constructor.
        _storage = storage
        _thumbnailService = thumbnailService

        ApplySvgIcons()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' UIコントロールにSVGアイコンおよびスタイルを適用します。
    ''' </summary>
    Private Sub ApplySvgIcons()
        ' Both buttons get the same 15x15 SVG size and icon-left-of-text alignment so they match
        ' visually.
        btnBrowseInbox.ImageOptions.SvgImage = SvgIconProvider.GetIcon("folder_open")
        btnBrowseInbox.ImageOptions.SvgImageSize = New System.Drawing.Size(15, 15)
        btnBrowseInbox.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        btnBrowseInbox.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter

        btnClearCache.ImageOptions.SvgImage = SvgIconProvider.GetIcon("clear_cache")
        btnClearCache.ImageOptions.SvgImageSize = New System.Drawing.Size(15, 15)
        btnClearCache.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        btnClearCache.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
    End Sub

    ''' <summary>
    ''' サムネイルキャッシュの容量とファイル数を計測して表示を更新する
    ''' </summary>
    Private Async Function RefreshCacheInfoAsync() As Task
        ' With no thumbnail service there is nothing to measure, and the label and button keep
        ' whatever state they already have.
        If _thumbnailService Is Nothing Then
            Return
        End If

        ' The label and button change before the await, so the user sees progress and cannot start
        ' a clear while the measurement is still running.
        lblCacheInfo.Text = "現在のキャッシュ容量: 計算中..."
        btnClearCache.Enabled = False

        ' The directory is read on the UI thread, and the lambda captures this local string rather
        ' than reading the service property again.
        Dim cacheDirectory As String = _thumbnailService.DiskCacheDirectory
        Dim cacheInfo As Tuple(Of Long, Integer) = Await Task.Run(
            Function()
                ' The byte total comes from the service, while the file count comes from a
                ' separate recursive enumeration, so the two can disagree if files change between
                ' them.
                Dim totalBytes As Long = _thumbnailService.GetDiskCacheSizeBytes()
                Dim fileCount As Integer = 0
                Try
                    If Directory.Exists(cacheDirectory) Then
                        ' A missing directory leaves the count at 0. Count() runs the whole
                        ' enumeration inside the Try, so an error partway through also gives 0.
                        fileCount = Directory.EnumerateFiles(cacheDirectory, "*", SearchOption.AllDirectories).Count()
                    End If
                Catch ex As Exception
                    ' 列挙に失敗した場合は 0 件として扱う
                End Try
                Return Tuple.Create(totalBytes, fileCount)
            End Function)

        ' The form may have been closed and disposed during the await, and touching its controls
        ' would then fail, so the update is skipped.
        If Not IsDisposed Then
            _lastCacheFileCount = cacheInfo.Item2
            lblCacheInfo.Text = String.Format(CultureInfo.InvariantCulture,
                                              "現在のキャッシュ容量: {0}（{1}ファイル）",
                                              AssetItem.FormatByteSize(cacheInfo.Item1),
                                              cacheInfo.Item2)
            ' The button is enabled only when files exist and no clear is running. For example, 0
            ' files disables it, and 40 files during a clear also leaves it disabled.
            btnClearCache.Enabled = Not _isClearingCache AndAlso _lastCacheFileCount > 0
        End If
    End Function

#End Region

#Region "EventHandler"

    ''' <summary>
    ''' 現在の設定値を画面に反映し、キャッシュ情報を計測する
    ''' </summary>
    Private Async Sub SettingsDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        FormLocationHelper.ApplyChildFormLocation(Me, Owner, 80)

        If _storage IsNot Nothing Then
            Dim config As LibraryConfig = _storage.Config
            ' The initial path is normalized by the same NormalizePathKey call used on OK, so the
            ' comparison there flags a real change only. It comes from
            ' EnsureDefaultInboxDirectory, not straight from config.InboxPath.
            _initialInboxPath = LibraryStorageService.NormalizePathKey(_storage.EnsureDefaultInboxDirectory())
            txtInboxPath.Text = _initialInboxPath
            ' Index 1 means Move and any other mode shows as index 0 (Copy), which matches the
            ' reverse mapping written back in btnOk_Click.
            cmbDropMode.SelectedIndex = If(config.DefaultDropTransferMode = DropTransferMode.Move, 1, 0)
            cmbDragOutMode.SelectedIndex = If(config.DefaultDragOutTransferMode = DropTransferMode.Move, 1, 0)
        End If

        If _thumbnailService IsNot Nothing Then
            ' Load is an Async Sub, so the dialog is usable while the cache is measured in the
            ' background.
            Await RefreshCacheInfoAsync()
        Else
            lblCacheInfo.Text = "現在のキャッシュ容量: 0 B（0ファイル）"
            btnClearCache.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' インボックスフォルダの選択ダイアログを開く
    ''' </summary>
    Private Sub btnBrowseInbox_Click(sender As Object, e As EventArgs) Handles btnBrowseInbox.Click
        Using dlg As New XtraFolderBrowserDialog()
            dlg.Description = "「インボックス」として使用する受皿フォルダを選択してください"
            ' The If operator turns a Nothing text into an empty string before Trim is called.
            Dim currentPath As String = If(txtInboxPath.Text, String.Empty).Trim()
            ' Only an existing folder is preselected, so a typed path that does not exist yet
            ' leaves the browser at its default location.
            If Not String.IsNullOrWhiteSpace(currentPath) AndAlso Directory.Exists(currentPath) Then
                dlg.SelectedPath = currentPath
            End If
            If dlg.ShowDialog(Me) = DialogResult.OK AndAlso Not String.IsNullOrWhiteSpace(dlg.SelectedPath) Then
                ' The chosen path is normalized so the text box already holds the form that OK
                ' compares and saves.
                txtInboxPath.Text = LibraryStorageService.NormalizePathKey(dlg.SelectedPath)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' 現在のインボックスフォルダをエクスプローラーで開く
    ''' </summary>
    Private Sub btnOpenInbox_Click(sender As Object, e As EventArgs) Handles btnOpenInbox.Click
        Dim currentPath As String = If(txtInboxPath.Text, String.Empty).Trim()
        ' This button never creates the folder; only OK offers to create one.
        If String.IsNullOrWhiteSpace(currentPath) OrElse Not Directory.Exists(currentPath) Then
            XtraMessageBox.Show(Me,
                                "指定されたフォルダが存在しません。先にフォルダを作成または選択してください。",
                                "フォルダ未検出",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            Return
        End If
        WebMarkupHelper.OpenFolderInExplorer(currentPath)
    End Sub

    ''' <summary>
    ''' 確認のうえサムネイルのディスクキャッシュを削除する
    ''' </summary>
    Private Async Sub btnClearCache_Click(sender As Object, e As EventArgs) Handles btnClearCache.Click
        ' The flag rejects a second click that arrives while the first clear is still awaiting.
        If _thumbnailService Is Nothing OrElse _isClearingCache Then
            Return
        End If

        ' Here the size is measured on the UI thread, just to show it in the confirmation text.
        Dim currentBytes As Long = _thumbnailService.GetDiskCacheSizeBytes()
        Dim confirmMessage As String = String.Format(CultureInfo.InvariantCulture,
                                                     "サムネイルのディスクキャッシュ（現在 {0}）をすべて削除しますか？" _
                                                     & Environment.NewLine _
                                                     & "（元画像ファイルやタグ・メモ・お気に入りには影響しません）",
                                                     AssetItem.FormatByteSize(currentBytes))
        If XtraMessageBox.Show(Me,
                               confirmMessage,
                               "キャッシュ削除の確認",
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Question) <> DialogResult.Yes Then
            Return
        End If

        ' Disabling OK and Cancel, together with the FormClosing check, keeps the dialog open
        ' until ClearDiskCacheAsync finishes.
        _isClearingCache = True
        btnClearCache.Enabled = False
        btnOk.Enabled = False
        btnCancel.Enabled = False
        lblCacheInfo.Text = "キャッシュを削除しています..."
        Dim clearFailed As Boolean = False

        Try
            Dim deletedCount As Integer = Await _thumbnailService.ClearDiskCacheAsync()
            HasClearedCache = True
            ' The total builds up over several clears in one session. For example, clearing 120
            ' files and then 5 gives 125.
            LastClearedCacheFileCount += deletedCount
            ' This refresh runs while _isClearingCache is still True, so it leaves the clear
            ' button disabled until Finally sets it again.
            Await RefreshCacheInfoAsync()
            XtraMessageBox.Show(Me,
                                String.Format(CultureInfo.InvariantCulture,
                                              "サムネイルキャッシュを削除しました（{0}ファイル）。",
                                              deletedCount),
                                "キャッシュ削除完了",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
        Catch ex As Exception
            ' Visual Basic does not allow Await inside Catch or Finally, so the failure is only
            ' recorded here and the refresh is done after the Try block.
            clearFailed = True
            XtraMessageBox.Show(Me,
                                "キャッシュの削除に失敗しました。" _
                                & Environment.NewLine _
                                & ex.Message,
                                "エラー",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error)
        Finally
            _isClearingCache = False
            If Not IsDisposed Then
                ' RefreshCacheInfoAsync ran while _isClearingCache was still True and left the
                ' button disabled. It is enabled here from the refreshed file count. If clearing
                ' failed, the count from before the attempt is used until the refresh below.
                btnClearCache.Enabled = _lastCacheFileCount > 0
                btnOk.Enabled = True
                btnCancel.Enabled = True
            End If
        End Try

        ' A failed clear may have deleted part of the cache, and the label still says it is deleting.
        If clearFailed AndAlso Not IsDisposed Then Await RefreshCacheInfoAsync()
    End Sub

    ''' <summary>
    ''' キャッシュ削除中はフォームを閉じられないようにする
    ''' </summary>
    Private Sub SettingsDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only closes the user starts are cancelled; closes from code or a system shutdown still
        ' go ahead.
        If _isClearingCache AndAlso e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' 設定をアプリケーション構成情報へ反映し保存する
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Without storage nothing is saved and HasInboxChanged stays False, but the caller still
        ' gets OK.
        If _storage Is Nothing Then
            DialogResult = DialogResult.OK
            Close()
            Return
        End If

        ' インボックスフォルダの検証と保存
        Dim newInboxPath As String = If(txtInboxPath.Text, String.Empty).Trim()
        ' A blank or whitespace-only path is rejected before normalization, and the dialog stays
        ' open with focus on the text box.
        If String.IsNullOrWhiteSpace(newInboxPath) Then
            XtraMessageBox.Show(Me,
                                "インボックスフォルダを指定してください。",
                                "入力エラー",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning)
            txtInboxPath.Focus()
            Return
        End If

        ' The existence check, the folder creation and the saved value all use the normalized
        ' path, so the three always agree.
        Dim normalizedInboxPath As String = LibraryStorageService.NormalizePathKey(newInboxPath)
        If Not Directory.Exists(normalizedInboxPath) Then
            Dim createAnswer As DialogResult = XtraMessageBox.Show(Me,
                                                                   "指定されたインボックスフォルダが存在しません。新しく作成しますか？" _
                                                                   & Environment.NewLine _
                                                                   & normalizedInboxPath,
                                                                   "フォルダ作成の確認",
                                                                   MessageBoxButtons.YesNo,
                                                                   MessageBoxIcon.Question)
            ' Answering No keeps the dialog open with nothing saved, so the user can fix the path.
            If createAnswer <> DialogResult.Yes Then
                txtInboxPath.Focus()
                Return
            End If

            Try
                ' CreateDirectory also creates any missing parent folders, and errors such as a
                ' bad path or denied access go to the Catch block.
                Directory.CreateDirectory(normalizedInboxPath)
            Catch ex As Exception
                XtraMessageBox.Show(Me,
                                    "フォルダの作成に失敗しました。" _
                                    & Environment.NewLine _
                                    & ex.Message,
                                    "フォルダ作成エラー",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                txtInboxPath.Focus()
                Return
            End Try
        End If

        Dim config As LibraryConfig = _storage.Config
        ' Both sides are normalized and compared without regard to case, so "C:\Inbox" and
        ' "c:\inbox" count as unchanged.
        Dim inboxPathChanged As Boolean = Not String.Equals(_initialInboxPath,
                                                            normalizedInboxPath,
                                                            StringComparison.OrdinalIgnoreCase)
        HasInboxChanged = inboxPathChanged

        ' UIコンボボックスの状態をDropTransferModeとして保存する
        config.InboxPath = normalizedInboxPath
        ' Index 1 is saved as Move and every other index, including -1 for no selection, as Copy.
        config.DefaultDropTransferMode = If(cmbDropMode.SelectedIndex = 1, DropTransferMode.Move, DropTransferMode.Copy)
        config.DefaultDragOutTransferMode = If(cmbDragOutMode.SelectedIndex = 1, DropTransferMode.Move, DropTransferMode.Copy)
        ' The fields are written to the Config object from storage and then saved. If SaveConfig
        ' throws, the dialog is not closed with OK.
        _storage.SaveConfig()

        DialogResult = DialogResult.OK
        Close()
    End Sub

#End Region

End Class
