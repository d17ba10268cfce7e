' Handles the main form's menu and toolbar commands: preview background and zoom, filter reset,
' opening web pages in the default browser, the About dialog, and cancelling running work. Most
' handlers are wired to two bar items, so the menu entry and the toolbar entry run the same code.
' Progress reports go through UpdateOperationProgress to the status bar. SetMainProgressVisible
' shows or hides the progress bar together with the cancel button. CancelActiveWork signals the
' form's two token sources, and CancelTokenSourceSafe cancels, disposes and clears a single
' source.
Imports System.Threading
Imports DevExpress.XtraEditors
Imports WebAssetVault.Models

Partial Public Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    Private Const Dalrilin2Url As String = "https://vendor.example/"
    Private Const LatestVersionUrl As String = "https://vendor.example/freesoft/"
    Private Const OnlineManualUrl As String = "https://vendor.example/help/web-asset-vault.html"

    ''' <summary>
    ''' Each view handler also handles its preview-pane twin, so both routes pass the same mode to
    ''' the shared setter.
    ''' </summary>
    Private Sub bbiViewBgWhite_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiViewBgWhite.ItemClick, bbiPrevBgWhite.ItemClick
        SetPreviewBackgroundMode(PreviewBackgroundMode.White)
    End Sub

    Private Sub bbiViewBgDark_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiViewBgDark.ItemClick, bbiPrevBgDark.ItemClick
        SetPreviewBackgroundMode(PreviewBackgroundMode.Dark)
    End Sub

    Private Sub bbiViewZoomFit_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiViewZoomFit.ItemClick, bbiPrevZoomFit.ItemClick
        SetPreviewZoomMode(False)
    End Sub

    Private Sub bbiViewZoomActual_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiViewZoomActual.ItemClick, bbiPrevZoomActual.ItemClick
        SetPreviewZoomMode(True)
    End Sub

    Private Sub bbiResetFilters_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiResetFilters.ItemClick
        ResetAllFilters()
    End Sub

    Private Sub bbiOpenOnlineManual_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiToolbarManual.ItemClick, bbiOpenOnlineManual.ItemClick
        OpenUrlInDefaultBrowser(OnlineManualUrl)
    End Sub

    Private Sub bbiCheckLatestVersion_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCheckLatestVersion.ItemClick, bbiToolbarCheckLatest.ItemClick
        OpenUrlInDefaultBrowser(LatestVersionUrl)
    End Sub

    Private Sub bbiOpenDalrilinSite_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiOpenDalrilinSite.ItemClick, bbiDalrilinCredit.ItemClick
        OpenUrlInDefaultBrowser(Dalrilin2Url)
    End Sub

    Private Sub barManagerMain_HighlightedLinkChanged(sender As Object, e As DevExpress.XtraBars.HighlightedLinkChangedEventArgs) Handles barManagerMain.HighlightedLinkChanged
        ' While the credit item or the active folder path item is highlighted, the cursor becomes
        ' a hand. Any other item, or no link at all, restores the default cursor.
        Dim useHandCursor As Boolean = e.Link IsNot Nothing AndAlso
            (ReferenceEquals(e.Link.Item, bbiDalrilinCredit) OrElse
             ReferenceEquals(e.Link.Item, bsiActiveFolderPath))
        barDockControlBottom.Cursor = If(useHandCursor, Cursors.Hand, Cursors.Default)
    End Sub

    Private Sub bbiAbout_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiAbout.ItemClick
        ' Using disposes the modal dialog once it closes.
        Using aboutForm As New AboutForm()
            aboutForm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub OpenUrlInDefaultBrowser(url As String)
        Try
            ' UseShellExecute must be True so the shell hands the URL to the default browser.
            ' Without it, Process.Start treats the string as an executable path.
            Dim startInfo As New ProcessStartInfo(url) With {
                .UseShellExecute = True
            }
            ' Process.Start can return Nothing when no new process starts. Using accepts Nothing
            ' and only releases the returned handle; the browser keeps running.
            Using Process.Start(startInfo)

            End Using
        Catch ex As Exception
            ' Any launch failure becomes a warning box showing the URL and the exception message,
            ' so the error never leaves this method.
            XtraMessageBox.Show(Me,
                                "既定のブラウザを開けませんでした。" & Environment.NewLine & url & Environment.NewLine & ex.Message,
                                "ブラウザ起動エラー",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub bbiCancelMain_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbiCancelMain.ItemClick
        CancelActiveWork()
    End Sub

    Private Sub CancelActiveWork()
        ' Each source is cancelled at most once and stays assigned, unlike in
        ' CancelTokenSourceSafe, which also disposes and clears it.
        If Me._operationCts IsNot Nothing AndAlso Not Me._operationCts.IsCancellationRequested Then
            Me._operationCts.Cancel()
        End If

        If Me._folderLoadCts IsNot Nothing AndAlso Not Me._folderLoadCts.IsCancellationRequested Then
            Me._folderLoadCts.Cancel()
        End If

        ' The button is disabled right away, so further clicks do nothing while cancellation is
        ' pending.
        bbiCancelMain.Enabled = False
        SetStatusText("処理をキャンセルしています...")
    End Sub

    ''' <summary>
    ''' Moves the status-bar progress and caption while an operation reports progress.
    ''' </summary>
    Private Sub UpdateOperationProgress(info As OperationProgressInfo)
        ' A null report is ignored. An empty message still updates the percentage but keeps the
        ' previous status text.
        If info Is Nothing Then Return
        SetMainProgressPercent(info.Percentage)
        If Not String.IsNullOrEmpty(info.Message) Then SetStatusText(info.Message)
    End Sub

    Private Sub SetMainProgressVisible(visible As Boolean, statusText As String, percent As Integer)
        SetStatusText(statusText)
        ' One flag drives the progress bar's visibility and the cancel button's visibility and
        ' enabled state, so cancel is offered only while progress is shown.
        beiMainProgress.Visibility = If(visible, DevExpress.XtraBars.BarItemVisibility.Always, DevExpress.XtraBars.BarItemVisibility.Never)
        SetMainProgressPercent(percent)
        bbiCancelMain.Visibility = If(visible, DevExpress.XtraBars.BarItemVisibility.Always, DevExpress.XtraBars.BarItemVisibility.Never)
        bbiCancelMain.Enabled = visible
    End Sub

    ''' <summary>
    ''' The source is passed ByRef so the caller's field ends as Nothing. Cancel and Dispose each
    ''' swallow their own exceptions, so disposal and clearing still happen. A second call returns
    ''' at once.
    ''' </summary>
    Private Shared Sub CancelTokenSourceSafe(ByRef cts As CancellationTokenSource)
        If cts Is Nothing Then Return
        Try
            cts.Cancel()
        Catch
        End Try
        Try
            cts.Dispose()
        Catch
        End Try
        cts = Nothing
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The Finally block makes sure base disposal runs even if disposing components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
