Imports WebAssetVault.Models

''' <summary>The jobs of the main window that change files, one short test each.</summary>
<Collection("App")>
Public Class MainFormFileJobTests
    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own data directory and
    ''' temp folders. The "App" collection keeps these tests from running in parallel with the
    ''' others in it.
    ''' </summary>
    Private ReadOnly _env As New AppEnvironment()
    Private ReadOnly _library As String = NewTempDir()
    ''' <summary>
    ''' Sources for imports and drops live here, outside the library, so the tests can check whether
    ''' they remain afterwards.
    ''' </summary>
    Private ReadOnly _outside As String = NewTempDir()

    ''' <summary>
    ''' Every test starts with a 16×16 a.png in a registered library; AddLibraryFolder must report
    ''' success.
    ''' </summary>
    Public Sub New()
        WritePng(Path.Combine(_library, "a.png"), 16, 16)
        Assert.True(New LibraryStorageService(_env.DataDirectory).AddLibraryFolder(_library))
    End Sub

    Private Function Storage() As LibraryStorageService
        ' A new service on each call, so checks made after _env.Use do not reuse an instance
        ' created before the form ran.
        Return New LibraryStorageService(_env.DataDirectory)
    End Function

    Private Shared Function Imported(form As MainForm) As Boolean
        ' The import's own status may already be replaced by the reloaded view's.
        Return (form.bsiStatusText.Caption.StartsWith("取り込み完了", StringComparison.Ordinal) OrElse IsLoaded(form)) AndAlso form.bbiImportFiles.Enabled
    End Function

    Private Function FilesIn(folder As String) As String()
        ' Sorted so the assertions do not depend on the order in which the file system lists
        ' files.
        Return Directory.GetFiles(folder).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n).ToArray()
    End Function

    <Fact>
    Public Sub Job15_ImportByDialogCopiesWithAUniqueName()
        ' Its name clashes with the library's a.png, so the import must choose "a (1).png" and
        ' leave the source in place.
        Dim source = WritePng(Path.Combine(_outside, "a.png"), 8, 8)
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ' The handler is registered before the click that opens the dialog, so it is ready
                ' when the dialog appears.
                Ui.WhenModal(Sub(dialog) OpenFile(dialog, source))
                Ui.Click(form, form.bbiImportFiles)
                Ui.WaitFor(Function() Imported(form) AndAlso Shown(form).Contains("a (1).png"), what:="the imported file")
            End Sub)
        Assert.True(File.Exists(source))
        Assert.Equal({"a (1).png", "a.png"}, FilesIn(_library))
    End Sub

    <Fact>
    Public Sub Job16_DroppedFilesAreCopiedOrMovedWithShift()
        Dim copied = WritePng(Path.Combine(_outside, "copied.png"), 8, 8)
        Dim moved = WritePng(Path.Combine(_outside, "moved.png"), 8, 8)
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ' Key state 8 (Ctrl) must copy and key state 4 (Shift) must move, as the
                ' File.Exists checks after the session show.
                DropOn(form.grdAssets, FileDrop(copied), 8)
                Ui.WaitFor(Function() Imported(form) AndAlso Shown(form).Contains("copied.png"), what:="the copy")
                DropOn(form.grdAssets, FileDrop(moved), 4)
                Ui.WaitFor(Function() Imported(form) AndAlso Shown(form).Contains("moved.png"), what:="the move")
            End Sub)
        Assert.True(File.Exists(copied))
        Assert.False(File.Exists(moved))
        Assert.Equal({"a.png", "copied.png", "moved.png"}, FilesIn(_library))
    End Sub

    <Fact>
    Public Sub Job17_AssetsDraggedOntoATreeFolderMoveWithTheirMetadata()
        Dim subFolder = Directory.CreateDirectory(Path.Combine(_library, "sub")).FullName
        Storage().SetTags(Path.Combine(_library, "a.png"), {"hero"})
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                Dim target = NodeFor(form, _library)
                ' Expanding creates the child nodes; without it NodeFor would not find the sub
                ' folder.
                target.Expand()
                Dim subNode = NodeFor(form, subFolder)
                Dim data = FileDrop(Path.Combine(_library, "a.png"))
                ' Carries both the shell's file list and the application's own asset-path format,
                ' as a drag from the grid does.
                data.SetData("WebAssetVault.AssetFilePaths", {Path.Combine(_library, "a.png")})
                ' Shift state at the centre of the sub folder's node, so the file moves into that
                ' folder.
                DropOn(form.treFolders, data, 4, Middle(subNode))
                Ui.WaitFor(Function() Imported(form) AndAlso File.Exists(Path.Combine(subFolder, "a.png")), what:="the move")
            End Sub)
        Assert.False(File.Exists(Path.Combine(_library, "a.png")))
        ' The tag follows the file to its new path.
        Assert.Equal("hero", Storage().GetMetadata(Path.Combine(subFolder, "a.png")).Tags.Single())
    End Sub

    <Fact>
    Public Sub Job18_FoldersAreCreatedRenamedMovedAndDeleted()
        Dim photos = Directory.CreateDirectory(Path.Combine(_library, "photos")).FullName
        WritePng(Path.Combine(photos, "p.png"), 8, 8)
        Storage().SetTags(Path.Combine(photos, "p.png"), {"kept"})
        Dim images = Path.Combine(_library, "images")
        Dim archive = Path.Combine(_library, "archive")
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                Ui.WhenModal(Sub(box) TypeAndOk(box, "archive"))
                Ui.Click(form, form.bbiTreeNewFolder)
                ' Checked straight after the click without waiting, so folder creation has to
                ' finish inside the click.
                Assert.True(Directory.Exists(archive))

                ' Expanded again before the photos node is looked up, since NodeFor only sees
                ' nodes that exist.
                NodeFor(form, _library).Expand()
                ShowFolder(form, photos)
                Ui.WhenModal(Sub(box) TypeAndOk(box, "images"))
                Ui.Click(form, form.bbiTreeRenameFolder)
                Assert.True(Directory.Exists(images))

                NodeFor(form, _library).Expand()
                Dim data As New DataObject()
                ' The folder-drag format holds the path of "images"; key state 0 means no modifier
                ' keys.
                data.SetData("WebAssetVault.TreeFolderPath", images)
                DropOn(form.treFolders, data, 0, Middle(NodeFor(form, archive)))
                ' Waits for the folder on disk and for the view to reload.
                Ui.WaitFor(Function() Directory.Exists(Path.Combine(archive, "images")) AndAlso IsLoaded(form), what:="the folder move")
            End Sub)
        ' The tags of p.png survived both the rename photos→images and the move under archive.
        Assert.Equal("kept", Storage().GetMetadata(Path.Combine(archive, "images", "p.png")).Tags.Single())

        _env.Use(Sub(form)
                ShowFolder(form, _library)
                NodeFor(form, _library).Expand()
                ShowFolder(form, archive)
                ' The confirmation is answered in advance, because the click blocks while it is
                ' shown.
                AnswerModals("Yes")
                Ui.Click(form, form.bbiTreeDeleteFolder)
                Ui.WaitFor(Function() Not Directory.Exists(archive), what:="the folder deletion")
            End Sub)
        ' Deleting the folder also dropped the metadata of files inside it, so GetMetadata returns
        ' Nothing.
        Assert.Null(Storage().GetMetadata(Path.Combine(archive, "images", "p.png")))
    End Sub

    <Fact>
    Public Sub Job19_DeletedAssetsLoseTheirFilesAndMetadata()
        Storage().SetTags(Path.Combine(_library, "a.png"), {"gone"})
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ' Row 0 is a.png, the only file in the library.
                ClickTile(form, 0)
                AnswerModals("Yes")
                Ui.Click(form, form.bbiAssetDelete)
                Ui.WaitFor(Function() Shown(form).Length = 0, what:="the view without the file")
            End Sub)
        Assert.False(File.Exists(Path.Combine(_library, "a.png")))
        Assert.Null(Storage().GetMetadata(Path.Combine(_library, "a.png")))
    End Sub

    <Fact>
    Public Sub Job21_CtrlZUndoesTheLastRenameWithItsMetadata()
        ' The tag is set before the form opens so the check can confirm the metadata follows the
        ' rename and then the undo.
        Storage().SetTags(Path.Combine(_library, "a.png"), {"hero"})
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ClickTile(form, 0)
                Ui.WhenModal(Sub(renameForm)
                                 Named(Of TextBox)(renameForm, "txtPrefix").Text = "x-"
                                 ' Answers the two message boxes of the run in order, Yes and then
                                 ' OK.
                                 AnswerModals("Yes", "OK")
                                 Named(Of Button)(renameForm, "btnExecuteRename").PerformClick()
                                 ' The close button becoming enabled again marks the end of the
                                 ' run.
                                 Ui.WaitFor(Function() File.Exists(Path.Combine(_library, "x-a.png")) AndAlso Named(Of Button)(renameForm, "btnClose").Enabled, what:="the rename")
                                 Named(Of Button)(renameForm, "btnClose").PerformClick()
                             End Sub)
                Ui.Click(form, form.bbiBatchRename)
                Ui.WaitFor(Function() form.bbiUndoRename.Enabled AndAlso Shown(form).Contains("x-a.png"), what:="the renamed view")
                Assert.Equal("hero", Storage().GetMetadata(Path.Combine(_library, "x-a.png")).Tags.Single())

                ' Ctrl+Z is sent to the form while the grid is active, and its confirmation is
                ' answered Yes beforehand.
                form.ActiveControl = form.grdAssets
                AnswerModals("Yes")
                Key(form, Keys.Control Or Keys.Z)
                ' The undo is finished once a.png is shown again and the undo command is disabled,
                ' with nothing left to undo.
                Ui.WaitFor(Function() Shown(form).Contains("a.png") AndAlso Not form.bbiUndoRename.Enabled, what:="the undo")
            End Sub)
        Assert.Equal({"a.png"}, FilesIn(_library))
        Assert.Equal("hero", Storage().GetMetadata(Path.Combine(_library, "a.png")).Tags.Single())
    End Sub

    <Fact>
    Public Sub Job23_SettingsFromTheMenuAreSaved()
        _env.Use(Sub(form)
                Ui.WhenModal(Sub(dialog)
                                 ' Waits until the dialog has filled the cache-size label before
                                 ' changing anything.
                                 Ui.WaitFor(Function() Named(Of Label)(dialog, "lblCacheInfo").Text.Contains("ファイル"), what:="the cache size")
                                 ' Index 1 is the entry saved as DropTransferMode.Move, as the
                                 ' assertion after the session shows.
                                 Named(Of ComboBox)(dialog, "cmbDropMode").SelectedIndex = 1
                                 Named(Of Button)(dialog, "btnOk").PerformClick()
                             End Sub)
                Ui.Click(form, form.bbiSettings)
            End Sub)
        Assert.Equal(DropTransferMode.Move, Storage().Config.DefaultDropTransferMode)
    End Sub

    <Fact>
    Public Sub Job24_AboutShowsTheVersion()
        ' Both values are read inside the modal handler, which closes the dialog before the
        ' asserts run.
        Dim version As String = Nothing
        Dim inkedRows As Integer = 0
        _env.Use(Sub(form)
                Ui.WhenModal(Sub(about)
                                 version = Named(Of Label)(about, "lblVersion").Text
                                 ' The long description must wrap: its ink spans more than two lines' height.
                                 Dim description = Named(Of Label)(about, "lblDescription")
                                 Using shot As New Bitmap(description.Width, description.Height)
                                     description.DrawToBitmap(shot, New Rectangle(Point.Empty, shot.Size))
                                     ' Counts pixel rows that contain at least one pixel with
                                     ' brightness below 0.4. With a 15-pixel default font, more
                                     ' than 30 such rows are needed to pass.
                                     inkedRows = Enumerable.Range(0, shot.Height).Count(Function(y) Enumerable.Range(0, shot.Width).Any(Function(x) shot.GetPixel(x, y).GetBrightness() < 0.4F))
                                 End Using
                                 ' Closing the dialog lets the blocked Ui.Click return.
                                 Named(Of Button)(about, "btnClose").PerformClick()
                             End Sub)
                Ui.Click(form, form.bbiAbout)
            End Sub)
        Assert.StartsWith("バージョン ", version)
        Assert.True(inkedRows > 2 * SystemFonts.DefaultFont.Height, "rows with ink: " & inkedRows)
    End Sub

    <Fact>
    Public Sub Job26_ExitSavesPendingEditsAndLayout()
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ClickTile(form, 0)
                ' The memo is typed without any save step, so exiting must flush the pending edit.
                form.memMetaNotes.Text = "typed just before exit"
                form.trkThumbSize.Value = 96
                Ui.Click(form, form.bbiExit)
                ' Either state is accepted, depending on whether the form was disposed or only
                ' hidden when it closed.
                Assert.True(form.IsDisposed OrElse Not form.Visible)
            End Sub)
        Assert.Equal("typed just before exit", Storage().GetMetadata(Path.Combine(_library, "a.png")).Memo)
        Assert.Equal(96, Storage().Config.ThumbnailSize)
        ' The folder that was last shown is stored as the path to reopen.
        Assert.Equal(_library, Storage().Config.LastSelectedPath)
    End Sub
End Class
