Imports ImageMagick

<Collection("App")>
Public Class WebpExportFormTests
    ''' <summary>
    ''' One export in the modal dialog, as the main window opens it; the dialog closes itself
    ''' after a run that wrote files, else by its close button, and asks no "still running" question.
    ''' </summary>
    Private Shared Function Export(sources As String(), configure As Action(Of WebpExportForm)) As WebpExportSummary
        ' Both locals are written inside the closure that Ui.Run executes and are read after it
        ' returns; confirmations counts any extra question shown after the result box and must
        ' stay zero.
        Dim summary As WebpExportSummary = Nothing
        Dim confirmations = 0
        Ui.Run(Sub()
                   Using form As New WebpExportForm(sources, New CompositeImageDecoder())
                       ' Each modal handler is registered before the step that opens its modal:
                       ' the outer one ahead of ShowDialog, the next ahead of the btnExport click
                       ' for the result box, and the innermost ahead of pressing OK.
                       Ui.WhenModal(Sub(shown)
                                        configure(form)
                                        Ui.WhenModal(Sub(resultBox)
                                                         Ui.WhenModal(Sub(confirm)
                                                                          confirmations += 1
                                                                          Ui.Press(confirm, "No")
                                                                      End Sub)
                                                         Ui.Press(resultBox, "OK")
                                                     End Sub)
                                        form.btnExport.PerformClick()
                                        ' Waiting on both LastSummary and an enabled close button
                                        ' makes sure the run has ended before the dialog is
                                        ' closed.
                                        Ui.WaitFor(Function() form.LastSummary IsNot Nothing AndAlso form.btnClose.Enabled, what:="the export")
                                        ' After a run that wrote files the dialog has already
                                        ' closed itself; a run that wrote nothing, such as the
                                        ' all-skip case below, still needs the close button.
                                        If form.Visible Then form.btnClose.PerformClick()
                                    End Sub)
                       ' ShowDialog blocks until the dialog closes, and the handler registered
                       ' above carries out the whole export while it is open.
                       form.ShowDialog()
                       summary = form.LastSummary
                   End Using
               End Sub)
        Assert.Equal(0, confirmations)
        Return summary
    End Function

    <Fact>
    Public Sub PngAndSvgAreExportedWithQualityResizeAndConflictRules()
        Dim dir = NewTempDir()
        Dim sources = {WritePng(Path.Combine(dir, "a.png"), 400, 200), WriteSvg(Path.Combine(dir, "b.svg"), 400, 200)}

        ' Resize bounds of 100x100 turn each 400x200 source into 100x50, because the width limits
        ' the scale to 0.25 and that takes the height to 50.
        Dim first = Export(sources, Sub(f)
                                        f.trkQuality.Value = 40
                                        f.chkEnableResize.Checked = True
                                        f.spnMaxWidth.Value = 100
                                        f.spnMaxHeight.Value = 100
                                    End Sub)
        Assert.Equal(2, first.SucceededCount)
        For Each name In {"a.webp", "b.webp"}
            Using img As New MagickImage(Path.Combine(dir, name))
                Assert.Equal(MagickFormat.WebP, img.Format)
                Assert.Equal(100UI, img.Width)
                Assert.Equal(50UI, img.Height)
            End Using
        Next

        ' Index 0 keeps the existing a.webp and b.webp and writes a-1.webp and b-1.webp beside
        ' them.
        Assert.Equal(2, Export(sources, Sub(f) f.cmbConflictAction.SelectedIndex = 0).SucceededCount)
        Assert.True(File.Exists(Path.Combine(dir, "a-1.webp")) AndAlso File.Exists(Path.Combine(dir, "b-1.webp")))

        ' Index 1 replaces a.webp in place; this fresh dialog leaves resize off, so the file comes
        ' back 400 wide and the folder still holds four webp files.
        Dim overwritten = Export(sources, Sub(f) f.cmbConflictAction.SelectedIndex = 1)
        Assert.Equal(2, overwritten.SucceededCount)
        Assert.Equal(4, Directory.GetFiles(dir, "*.webp").Length)
        Using img As New MagickImage(Path.Combine(dir, "a.webp"))
            Assert.Equal(400UI, img.Width)
        End Using

        ' Index 2 skips both existing outputs, so nothing is written.
        Dim skipped = Export(sources, Sub(f) f.cmbConflictAction.SelectedIndex = 2)
        Assert.Equal(2, skipped.SkippedCount)
        Assert.Equal(0, skipped.SucceededCount)
    End Sub
End Class

<Collection("App")>
Public Class SettingsDialogTests
    <Fact>
    Public Async Function CacheIsShownAndClearedAndOkSavesInboxAndModes() As Task
        Dim dataDir = NewTempDir()
        Dim storage As New LibraryStorageService(dataDir)
        storage.Config.InboxPath = NewTempDir()
        Dim thumbs As New ThumbnailService(storage.ThumbnailCacheDirectory)
        Dim picture = WritePng(Path.Combine(NewTempDir(), "a.png"), 300, 300)
        Dim info As New FileInfo(picture)
        ' Generating one thumbnail fills the cache folder, which the dialog is then expected to
        ' report as two files.
        Assert.True((Await thumbs.GetThumbnailAsync(picture, info.Length, info.LastWriteTimeUtc, CancellationToken.None)).Success)
        Dim newInbox = Path.Combine(NewTempDir(), "inbox")

        Ui.Run(Sub()
                   Using dialog As New SettingsDialog(storage, thumbs)
                       dialog.Show()
                       Ui.WaitFor(Function() dialog.btnClearCache.Enabled, what:="the cache size")
                       Assert.Contains("2ファイル", dialog.lblCacheInfo.Text)

                       ' The answers are queued before the click: Yes for the confirmation, then
                       ' OK for the message that follows the clearing.
                       AnswerModals("Yes", "OK")
                       dialog.btnClearCache.PerformClick()
                       ' Clearing finishes asynchronously, so the code waits until the dialog
                       ' reports it and OK is enabled again before checking the size.
                       Ui.WaitFor(Function() dialog.HasClearedCache AndAlso dialog.btnOk.Enabled, what:="the cache clearing")
                       Assert.Equal(0, thumbs.GetDiskCacheSizeBytes())
                       Assert.Contains("0ファイル", dialog.lblCacheInfo.Text)

                       dialog.txtInboxPath.Text = newInbox
                       dialog.cmbDropMode.SelectedIndex = 1
                       dialog.cmbDragOutMode.SelectedIndex = 1
                       ' newInbox does not exist yet; Yes answers the question that OK raises, and
                       ' the folder is found on disk afterwards.
                       AnswerModals("Yes")
                       dialog.btnOk.PerformClick()
                       Assert.True(dialog.HasInboxChanged)
                   End Using
               End Sub)
        thumbs.Dispose()

        ' A second service over the same data folder reads the config back from disk, showing that
        ' OK saved the settings and did not only hold them in memory.
        Dim saved = New LibraryStorageService(dataDir).Config
        Assert.Equal(newInbox, saved.InboxPath)
        Assert.True(Directory.Exists(newInbox))
        Assert.Equal(DropTransferMode.Move, saved.DefaultDropTransferMode)
        Assert.Equal(DropTransferMode.Move, saved.DefaultDragOutTransferMode)
    End Function

    <Fact>
    Public Sub ADialogOpensOffsetFromItsOwner()
        Ui.Run(Sub()
                   Using owner As New Form() With {.StartPosition = FormStartPosition.Manual, .Location = New Point(100, 60), .Size = New Size(600, 500)}
                       owner.Show()
                       Using about As New AboutForm()
                           about.Show(owner)
                           ' Pumping messages lets the dialog place itself before its location is
                           ' read.
                           Ui.Pump(50)
                           ' The owner sits at (100, 60), so the dialog is expected 80 pixels to
                           ' the right and 80 down, at (180, 140).
                           Assert.Equal(New Point(180, 140), about.Location)
                           Assert.StartsWith("バージョン ", about.lblVersion.Text)
                       End Using
                   End Using
               End Sub)
    End Sub
End Class
