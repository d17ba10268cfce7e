''' <summary>
''' Tests for batch renaming, first through the service and then through its dialog.
''' RenameEngineTests writes real 2×2 PNG files into a fresh temp folder and turns them into
''' AssetItems with the scanner. It then checks BuildPreview's new names and statuses for each rule,
''' how name clashes are handled, and the execute, undo, cancel and rollback paths of
''' ExecuteRenameAsync and UndoLastAsync. The service keeps undo state between these calls, and
''' CanUndo reports it. BatchRenameFormTests drives the dialog on the UI thread through Ui.Run. The
''' GridRows extension reads the preview names back from the dialog's grid.
''' </summary>
<Collection("App")>
Public Class RenameEngineTests
    Private ReadOnly _dir As String = NewTempDir()
    ''' <summary>
    ''' The service holds the undo state checked through CanUndo, so each test needs its own
    ''' instance.
    ''' </summary>
    Private ReadOnly _service As New BatchRenameService()

    Private Function Items(ParamArray names As String()) As List(Of AssetItem)
        Dim scanner As New AssetScannerService()
        ' Each name is written as a 2×2 PNG in the test folder, and the item is created with
        ' Nothing for storage.
        Return names.Select(Function(n) scanner.CreateAssetItemFromPath(WritePng(Path.Combine(_dir, n), 2, 2), Nothing)).ToList()
    End Function

    Private Function NewNames(items As List(Of AssetItem), options As RenameRuleOptions) As String
        ' Joins the new names with '|' so a whole preview can be compared as one string.
        Return String.Join("|", _service.BuildPreview(items, options).Select(Function(r) r.NewFileName))
    End Function

    <Fact>
    Public Sub EveryRuleChangesTheNameAsWritten()
        ' Two sample names: one with a double space, the other with full-width letters and digits
        ' and a double hyphen.
        Dim files = Items("My Photo  Final.PNG", "ＡＢＣ１２--x.png")
        ' Search is case-insensitive by default, so "photo" replaces "Photo"; with IgnoreCase
        ' False on the next line, nothing changes.
        Assert.Equal("My Image  Final.PNG|ＡＢＣ１２--x.png", NewNames(files, New RenameRuleOptions With {.SearchText = "photo", .ReplaceText = "Image"}))
        Assert.Equal("My Photo  Final.PNG|ＡＢＣ１２--x.png", NewNames(files, New RenameRuleOptions With {.SearchText = "photo", .ReplaceText = "Image", .IgnoreCase = False}))
        Assert.Equal("My Photo  Final.PNG|ABC12--x.png", NewNames(files, New RenameRuleOptions With {.NormalizeFullWidthAlnum = True}))
        ' Every space becomes a hyphen, so two spaces give "--"; on the next line CollapseHyphens
        ' merges that run and the existing "--" into one hyphen.
        Assert.Equal("My-Photo--Final.PNG|ＡＢＣ１２--x.png", NewNames(files, New RenameRuleOptions With {.ReplaceSpaceWithHyphen = True}))
        Assert.Equal("My-Photo-Final.PNG|ＡＢＣ１２-x.png", NewNames(files, New RenameRuleOptions With {.ReplaceSpaceWithHyphen = True, .CollapseHyphens = True}))
        ' Lower-casing also changes the extension and the full-width letters.
        Assert.Equal("my photo  final.png|ａｂｃ１２--x.png", NewNames(files, New RenameRuleOptions With {.ToLowerCase = True}))
        Assert.Equal("pre-My Photo  Final-post.PNG|pre-ＡＢＣ１２--x-post.png", NewNames(files, New RenameRuleOptions With {.Prefix = "pre-", .Suffix = "-post"}))
        ' Start 10, step 5 and three digits give 010 and 015, joined to the name with "_".
        Assert.Equal("010_My Photo  Final.PNG|015_ＡＢＣ１２--x.png", NewNames(files, New RenameRuleOptions With {.EnableSequence = True, .SequencePosition = Models.SequencePosition.Prefix, .StartNumber = 10, .StepNumber = 5, .ZeroPadDigits = 3, .SequenceSeparator = "_"}))
        ' ReplaceBaseName drops the old name; with default numbering it yields 01 and 02, and the
        ' prefix and suffix still wrap the number.
        Assert.Equal("p01s.PNG|p02s.png", NewNames(files, New RenameRuleOptions With {.EnableSequence = True, .SequencePosition = Models.SequencePosition.ReplaceBaseName, .SequenceSeparator = "", .Prefix = "p", .Suffix = "s"}))
        ' The full-width space also becomes a hyphen, and the leading and trailing underscores
        ' disappear, as the expected "draft-one.png" shows.
        Assert.Equal("draft-one.png", NewNames(Items("_draft　one_.png"), New RenameRuleOptions With {.ReplaceSpaceWithHyphen = True, .CollapseHyphens = True}))
        ' Sorting by name puts the full-width name first; the default suffix sequence then appends
        ' -01 and -02.
        Assert.Equal("ＡＢＣ１２--x-01.png|My Photo  Final-02.PNG", NewNames(files, New RenameRuleOptions With {.EnableSequence = True, .SortOrder = RenameSortOrder.FileNameAsc}))

        Dim rows = _service.BuildPreview(files, New RenameRuleOptions With {.ToLowerCase = True})
        Assert.True(rows.All(Function(r) r.Status = RenameItemStatus.Ready))
        Assert.Equal(RenameItemStatus.Unchanged, _service.BuildPreview(files, New RenameRuleOptions()).First().Status)
        ' Replacing the whole base name with nothing leaves an empty name, which is an Error.
        Assert.Equal(RenameItemStatus.Error, _service.BuildPreview(files, New RenameRuleOptions With {.SearchText = "ＡＢＣ１２--x", .ReplaceText = ""}).Last().Status)
        ' A colon in the prefix yields a name that counts as an Error.
        Assert.Equal(RenameItemStatus.Error, _service.BuildPreview(files, New RenameRuleOptions With {.Prefix = "a:b"}).First().Status)
    End Sub

    <Fact>
    Public Sub ClashesAreAutoResolvedOrReportedAsErrors()
        Dim files = Items("a.png", "b.png")
        WritePng(Path.Combine(_dir, "taken-01.png"), 2, 2)
        ' Step 0 with one digit gives both files the name "1". The second is auto-resolved to
        ' "1-1.png".
        Dim sameName As New RenameRuleOptions With {.EnableSequence = True, .SequencePosition = Models.SequencePosition.ReplaceBaseName, .StepNumber = 0, .ZeroPadDigits = 1}
        Dim resolved = _service.BuildPreview(files, sameName)
        Assert.Equal({"1.png", "1-1.png"}, resolved.Select(Function(r) r.NewFileName).ToArray())
        Assert.Equal(RenameItemStatus.AutoResolvedConflict, resolved(1).Status)

        sameName.AutoResolveConflicts = False
        Assert.Equal(RenameItemStatus.Error, _service.BuildPreview(files, sameName)(1).Status)

        ' "a"→"1" with prefix "taken-0" gives "taken-01.png", which already exists on disk, so the
        ' preview resolves it to "taken-01-1.png".
        Dim onDisk = _service.BuildPreview(files.Take(1).ToList(), New RenameRuleOptions With {.Prefix = "taken-0", .SearchText = "a", .ReplaceText = "1"})
        Assert.Equal("taken-01-1.png", onDisk(0).NewFileName)
    End Sub

    <Fact>
    Public Async Function ASwapOfTwoNamesExecutesAndUndoes() As Task
        Dim files = Items("a.png", "b.png")
        File.WriteAllText(files(0).FilePath, "A")
        File.WriteAllText(files(1).FilePath, "B")
        Dim rows = _service.BuildPreview(files, New RenameRuleOptions())
        ' The rows are edited after the preview so that each one targets the other's current file.
        ' The different contents, "A" and "B", show that the files really swapped.
        rows(0).NewFileName = "b.png" : rows(0).NewPath = files(1).FilePath : rows(0).Status = RenameItemStatus.Ready
        rows(1).NewFileName = "a.png" : rows(1).NewPath = files(0).FilePath : rows(1).Status = RenameItemStatus.Ready

        ' Passes Nothing for the three optional arguments.
        Dim result = Await _service.ExecuteRenameAsync(rows, Nothing, Nothing, Nothing, CancellationToken.None)
        Assert.True(result.Success, result.ErrorMessage)
        Assert.Equal("B", File.ReadAllText(files(0).FilePath))
        Assert.True(_service.CanUndo)

        Assert.True((Await _service.UndoLastAsync(Nothing, Nothing, Nothing, CancellationToken.None)).Success)
        Assert.Equal("A", File.ReadAllText(files(0).FilePath))
        Assert.False(_service.CanUndo)
    End Function

    ''' <summary>
    ''' Cancels its own token at the first progress report, so cancellation happens once the run has
    ''' started reporting.
    ''' </summary>
    Private Class CancelOnFirstReport
        Implements IProgress(Of OperationProgressInfo)
        Public ReadOnly Source As New CancellationTokenSource()
        Public Sub Report(value As OperationProgressInfo) Implements IProgress(Of OperationProgressInfo).Report
            Source.Cancel()
        End Sub
    End Class

    <Fact>
    Public Async Function CancellationAndAFailurePartWayRollBack() As Task
        Dim files = Items("a.png", "b.png", "c.png")
        Dim before = Directory.GetFiles(_dir).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n).ToArray()
        Dim rows = _service.BuildPreview(files, New RenameRuleOptions With {.Prefix = "new-"})

        Dim canceller As New CancelOnFirstReport()
        Dim canceled = Await _service.ExecuteRenameAsync(rows, Nothing, Nothing, canceller, canceller.Source.Token)
        Assert.False(canceled.Success)
        Assert.True(canceled.WasCanceled)
        ' After cancellation the folder holds the same file names as before.
        Assert.Equal(before, Directory.GetFiles(_dir).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n).ToArray())

        ' A file takes the last row's new name after the preview: the run fails there and rolls back.
        WritePng(Path.Combine(_dir, "new-c.png"), 2, 2)
        ' The same rows are reused, with targets computed before new-c.png existed.
        Dim failed = Await _service.ExecuteRenameAsync(rows, Nothing, Nothing, Nothing, CancellationToken.None)
        Assert.False(failed.Success)
        Assert.False(failed.WasCanceled)
        Assert.Contains("ロールバック", failed.ErrorMessage)
        Assert.True(File.Exists(files(0).FilePath) AndAlso File.Exists(files(1).FilePath) AndAlso File.Exists(files(2).FilePath))
        ' Files renamed earlier in the failed run are back under their old names, and nothing is
        ' left to undo.
        Assert.False(File.Exists(Path.Combine(_dir, "new-a.png")))
        Assert.False(_service.CanUndo)
    End Function
End Class

<Collection("App")>
Public Class BatchRenameFormTests
    <Fact>
    Public Sub SeoPresetWithSequenceRenamesAndTheDialogUndoes()
        Dim dir = NewTempDir()
        ' The files and the storage data live in separate temp folders.
        Dim storage As New LibraryStorageService(NewTempDir())
        Dim scanner As New AssetScannerService()
        ' All three are written as JPEG whatever their extension, so the test depends on names
        ' only, not on content matching the extension.
        Dim items = {"My Photo.PNG", "ＡＢＣ  test.png", "z--shot.jpg"}.
            Select(Function(n) scanner.CreateAssetItemFromPath(WriteJpeg(Path.Combine(dir, n), 2, 2), storage)).ToList()
        storage.SetTags(items(0).FilePath, {"hero"})
        Dim service As New BatchRenameService()

        Ui.Run(Sub()
                   Using form As New BatchRenameForm(items, service, storage, Nothing)
                       form.Show()
                       ' Pumps messages so the form can finish loading before the buttons are
                       ' used.
                       Ui.Pump(100)
                       form.btnApplySeoPreset.PerformClick()
                       form.chkEnableSequence.Checked = True
                       ' The preset with numbering gives lower-case, hyphenated names with a -NN
                       ' suffix; full-width letters are normalised and runs of spaces or hyphens
                       ' are merged.
                       Assert.Equal({"my-photo-01.png", "abc-test-02.png", "z-shot-03.jpg"}, form.gvPreview.GetRowCellValues())
                       Assert.True(form.btnExecuteRename.Enabled)

                       ' The preview's context menu copies the new name of the row under the pointer.
                       Dim table = form.grdPreview.Controls.OfType(Of DataGridView)().Single()
                       ' Cell (column 1, row 1) is the second row's new name; the right-click
                       ' lands 5 pixels inside it, so the menu acts on that row.
                       Dim cell = table.GetCellDisplayRectangle(1, 1, False)
                       Dim onMouseDown = GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                       onMouseDown.Invoke(table, {New MouseEventArgs(MouseButtons.Right, 1, cell.X + 5, cell.Y + 5, 0)})
                       Ui.Click(form, form.bbiPreviewCopyNewName)
                       Assert.Equal("abc-test-02.png", Clipboard.GetText())

                       AnswerModals("Yes", "OK")
                       form.btnExecuteRename.PerformClick()
                       ' The last target existing and undo becoming enabled together mark the end
                       ' of the run.
                       Ui.WaitFor(Function() File.Exists(Path.Combine(dir, "z-shot-03.jpg")) AndAlso form.btnUndoLast.Enabled, what:="the rename")
                       Assert.Equal({"abc-test-02.png", "my-photo-01.png", "z-shot-03.jpg"}, Directory.GetFiles(dir).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n).ToArray())
                       Assert.Equal("hero", storage.GetMetadata(Path.Combine(dir, "my-photo-01.png")).Tags.Single())

                       AnswerModals("Yes", "OK")
                       form.btnUndoLast.PerformClick()
                       ' The undo is finished once the first original name exists again and undo
                       ' is disabled.
                       Ui.WaitFor(Function() File.Exists(items(0).FilePath) AndAlso Not form.btnUndoLast.Enabled, what:="the undo")
                       Assert.True(items.All(Function(i) File.Exists(i.FilePath)))
                       Assert.Equal("hero", storage.GetMetadata(items(0).FilePath).Tags.Single())
                   End Using
               End Sub)
    End Sub
End Class

''' <summary>
''' Walks row handles from 0 upward until one is no longer valid. Each row must be a
''' RenamePreviewItem, or DirectCast throws.
''' </summary>
Friend Module GridRows
    ''' <summary>The new names the preview grid shows, row by row.</summary>
    <Runtime.CompilerServices.Extension>
    Friend Function GetRowCellValues(view As DevExpress.XtraGrid.Views.Grid.GridView) As String()
        Dim rows As New List(Of String)
        Dim handle = 0
        While view.IsValidRowHandle(handle)
            rows.Add(DirectCast(view.GetRow(handle), RenamePreviewItem).NewFileName)
            handle += 1
        End While
        Return rows.ToArray()
    End Function
End Module
