Imports ImageMagick
Imports WebAssetVault.Models

''' <summary>The jobs of the main window, one short test each, reached as the user reaches them.</summary>
<Collection("App")>
Public Class MainFormJobTests
    Private ReadOnly _env As New AppEnvironment()
    Private ReadOnly _library As String = NewTempDir()

    ''' <summary>
    ''' Writes each name as a 64×48 image in the format its extension selects, then registers the
    ''' library. The extension match is case-sensitive, so a name ending in ".PNG" is silently not
    ''' written.
    ''' </summary>
    Private Sub WithLibrary(ParamArray names As String())
        For Each name In names
            Dim target = Path.Combine(_library, name)
            Select Case Path.GetExtension(name)
                Case ".png" : WritePng(target, 64, 48)
                Case ".jpg" : WriteJpeg(target, 64, 48)
                Case ".svg" : WriteSvg(target, 64, 48)
                Case ".webp" : WriteMagick(target, 64, 48, MagickFormat.WebP)
                Case ".avif" : WriteMagick(target, 64, 48, MagickFormat.Avif)
            End Select
        Next
        Assert.True(New LibraryStorageService(_env.DataDirectory).AddLibraryFolder(_library))
    End Sub

    Private Function Settings() As LibraryConfig
        ' Reads the configuration through a new service on each call, after the form session has
        ' ended.
        Return New LibraryStorageService(_env.DataDirectory).Config
    End Function

    <Fact>
    Public Sub Job02_RegisterALibraryFromTheFileMenu()
        _env.Use(Sub(form)
                Ui.WhenModal(Sub(dialog) ChooseFolder(dialog, _library))
                Ui.Click(form, form.bbiAddLibrary)
                ' The root appears only once the dialog has closed and the library is added, so
                ' the check polls.
                Ui.WaitFor(Function() NodeFor(form, _library) IsNot Nothing, what:="the library root")
            End Sub)
        ' Exactly one library, the chosen folder, ends up in the settings.
        Assert.Equal({_library}, Settings().Libraries.Select(Function(l) l.Path).ToArray())
    End Sub

    <Fact>
    Public Sub Job03_UnregisterALibraryLeavesItsFiles()
        WithLibrary("a.png")
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                AnswerModals("Yes")
                Ui.Click(form, form.bbiTreeRemoveLibrary)
                ' The node is gone right after the click, without waiting.
                Assert.Null(NodeFor(form, _library))
            End Sub)
        Assert.Empty(Settings().Libraries)
        Assert.True(File.Exists(Path.Combine(_library, "a.png")))
    End Sub

    <Fact>
    Public Sub Job04_ChangeTheInboxFolder()
        Dim newInbox = NewTempDir()
        _env.Use(Sub(form)
                Ui.WhenModal(Sub(dialog) ChooseFolder(dialog, newInbox))
                Ui.Click(form, form.bbiTreeChangeInbox)
                ' The inbox node is found by its kind, not its path, and the check polls until its
                ' FullPath becomes the new folder.
                Ui.WaitFor(Function() NodeFor(form, Function(d) d.NodeKind = FolderNodeKind.Inbox).Tag.FullPath = newInbox, what:="the new inbox")
            End Sub)
        Assert.Equal(newInbox, Settings().InboxPath)
    End Sub

    <Fact>
    Public Sub Job05_BrowseAFolderShowsTilesSubfoldersAndCachesThumbnails()
        WithLibrary("a.png", "b.jpg", "c.svg", "d.webp", "e.avif")
        Directory.CreateDirectory(Path.Combine(_library, "sub"))
        ' Text inside a .png name gives a file that cannot be decoded, which exercises the error
        ' case.
        File.WriteAllText(Path.Combine(_library, "f-broken.png"), "garbage")
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ' The broken file is listed last, and the sub folder appears only in the tree, not
                ' as a tile.
                Assert.Equal({"a.png", "b.jpg", "c.svg", "d.webp", "e.avif", "f-broken.png"}, Shown(form))
                ' Only the first five items could be decoded; their width and description line
                ' come from the 64×48 images.
                Assert.All(Displayed(form).Take(5), Sub(i)
                                                     Assert.Equal(64, i.Width)
                                                     Assert.StartsWith("64×48 · ", i.DescriptionLine)
                                                 End Sub)
                Dim broken = Displayed(form).Last()
                Assert.True(broken.HasDecodeError)
                ' A decode failure shows a fixed marker text instead of the dimensions.
                Assert.Equal("読込不可", broken.DimensionsText)
                Dim root = NodeFor(form, _library)
                root.Expand()
                ' After expanding, the sub folder is the root's only child node.
                Assert.Equal({"sub"}, root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
            End Sub)
        ' Five decodable images, so at least five PNG thumbnails are expected anywhere under the
        ' cache folder.
        Assert.True(Directory.GetFiles(Path.Combine(_env.DataDirectory, "ThumbCache"), "*.png", SearchOption.AllDirectories).Length >= 5)
    End Sub

    <Fact>
    Public Sub Job06_FavouritesViewGathersFavouritesFromAllFolders()
        WithLibrary("a.png", "b.png")
        ' EnsureDefaultInboxDirectory returns the inbox path, so c.png is placed outside the
        ' library.
        Dim inboxFile = Path.Combine(New LibraryStorageService(_env.DataDirectory).EnsureDefaultInboxDirectory(), "c.png")
        WritePng(inboxFile, 8, 8)
        Dim storage As New LibraryStorageService(_env.DataDirectory)
        storage.SetFavorite(Path.Combine(_library, "b.png"), True)
        storage.SetFavorite(inboxFile, True)
        _env.Use(Sub(form)
                ShowFolder(form, Nothing)
                ' The favourites view gathers both favourites, from the library and from the
                ' inbox, in this order.
                Assert.Equal({"b.png", "c.png"}, Shown(form))
                ClickTile(form, 0)
                Ui.Click(form, form.bbiInspectorFavorite)
                ' Clearing the favourite on the focused tile removes it from this view right away.
                Assert.Equal({"c.png"}, Shown(form))
            End Sub)
        ' Once the favourite is cleared, b.png has no stored record at all.
        Assert.Null(New LibraryStorageService(_env.DataDirectory).GetMetadata(Path.Combine(_library, "b.png")))
    End Sub

    <Fact>
    Public Sub Job07_RefreshRereadsTheFolder()
        WithLibrary("a.png")
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ' Written after the view has loaded, so only a re-read can show it.
                WritePng(Path.Combine(_library, "new.png"), 8, 8)
                Key(form, Keys.F5)
                Ui.WaitFor(Function() Shown(form).Contains("new.png"), what:="the refreshed view")
            End Sub)
    End Sub

    <Fact>
    Public Sub Job08_SearchFilterSortAndReset()
        WithLibrary("apple.png", "berry.jpg", "cherry.svg")
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ' "rr" matches berry and cherry but not apple.
                form.txtSearch.Text = "rr"
                Ui.WaitFor(Function() Shown(form).SequenceEqual({"berry.jpg", "cherry.svg"}), what:="the search")
                ' Format filter index 3 keeps only the SVG file among the two search results.
                form.cmbFormatFilter.SelectedIndex = 3
                Assert.Equal({"cherry.svg"}, Shown(form))
                form.btnClearSearch.PerformClick()
                form.cmbFormatFilter.SelectedIndex = 0
                ' With the search cleared and all formats shown, sort field 1 gives cherry, berry,
                ' apple.
                form.cmbSortField.SelectedIndex = 1
                Ui.WaitFor(Function() Shown(form).SequenceEqual({"cherry.svg", "berry.jpg", "apple.png"}), what:="the sort")
                ' Size filter index 5 excludes all three 64×48 files.
                form.cmbSizeFilter.SelectedIndex = 5
                Assert.Empty(Shown(form))
                Ui.Click(form, form.bbiResetFilters)
                Assert.Equal({"apple.png", "berry.jpg", "cherry.svg"}, Shown(form))
                Key(form, Keys.Control Or Keys.F)
                ' Either test is accepted, since the window may not hold real keyboard focus
                ' during the test.
                Assert.True(form.txtSearch.Focused OrElse form.ActiveControl Is form.txtSearch)
            End Sub)
    End Sub

    <Fact>
    Public Sub Job09_PaneAndThumbnailSizeAreSavedAndRestored()
        _env.Use(Sub(form)
                ' Ctrl+B toggles the outer split's collapsed state, so two presses restore it.
                Key(form, Keys.Control Or Keys.B)
                Assert.True(form.splOuter.Collapsed)
                Key(form, Keys.Control Or Keys.B)
                Assert.False(form.splOuter.Collapsed)
                form.trkThumbSize.Value = 200
                ' The slider value sets a square image size for the extra-large tile style.
                Assert.Equal(New Size(200, 200), form.wevAssets.OptionsViewStyles.ExtraLarge.ImageSize)
                ' Closing saves the settings, which the asserts read, and the second session opens
                ' with them.
                form.Close()
            End Sub)
        Assert.Equal(200, Settings().ThumbnailSize)
        Assert.True(Settings().HasWindowLocation)
        _env.Use(Sub(form) Assert.Equal(200, form.trkThumbSize.Value))
    End Sub

    <Fact>
    Public Sub Job10_PreviewShowsTheFocusedPictureOnTheChosenBackground()
        WithLibrary("a.png")
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ClickTile(form, 0)
                ' The preview loads after the click, so the check polls.
                Ui.WaitFor(Function() form.picPreview.Image IsNot Nothing, what:="the preview")
                Ui.Click(form, form.bbiViewBgDark)
                ' The view-menu command and the preview's own background item share the same
                ' checked state.
                Assert.True(form.bbiPrevBgDark.Checked)
                Ui.Click(form, form.bbiViewZoomActual)
                ' Actual-size zoom puts the preview into Clip mode.
                Assert.Equal(DevExpress.XtraEditors.Controls.PictureSizeMode.Clip, form.picPreview.Properties.SizeMode)
                form.Close()
            End Sub)
        Assert.Equal(PreviewBackgroundMode.Dark, Settings().PreviewBackground)
    End Sub

    <Fact>
    Public Sub Job11_InspectorShowsDetailsAndSavesTagsMemoAndFavourite()
        WithLibrary("a.png")
        Dim file = Path.Combine(_library, "a.png")
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ClickTile(form, 0)
                Assert.Equal("PNG", form.lblMetaFormat.Text)
                Assert.Equal("64 × 48 px", form.lblMetaDimensions.Text)
                Assert.Equal(file, form.txtMetaPath.Text)
                form.txtMetaTags.Text = "hero, lp"
                ' Enter commits the typed tags.
                Key(form.txtMetaTags, Keys.Enter)
                form.memMetaNotes.Text = "top page"
                Ui.Click(form, form.bbiInspectorFavorite)
                ' The ?. operator keeps the poll running while no record exists yet.
                Ui.WaitFor(Function() New LibraryStorageService(_env.DataDirectory).GetMetadata(file)?.Memo = "top page", what:="the memo save")
                ' The new tag is added to the tag filter's choices.
                Assert.Contains("hero", form.cmbTagFilter.Items.Cast(Of Object)().Select(Function(o) o.ToString()))
            End Sub)
        Dim record = New LibraryStorageService(_env.DataDirectory).GetMetadata(file)
        ' "hero, lp" is split at the comma and trimmed into two tags, in the order typed.
        Assert.Equal({"hero", "lp"}, record.Tags.ToArray())
        Assert.True(record.IsFavorite)
    End Sub

    <Fact>
    Public Sub Job12_BulkTagsAndFavouriteForASelection()
        WithLibrary("a.png", "b.png")
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ' Ctrl+A selects every tile, so the tag edit and favourite toggle apply to both
                ' files.
                Key(form.grdAssets, Keys.Control Or Keys.A)
                ' The semicolon separates the input into two tags.
                Ui.WhenModal(Sub(box) TypeAndOk(box, "banner; sale"))
                Ui.Click(form, form.bbiAssetEditTags)
                Ui.Click(form, form.bbiAssetToggleFavorite)
            End Sub)
        Dim storage As New LibraryStorageService(_env.DataDirectory)
        For Each name In {"a.png", "b.png"}
            Dim record = storage.GetMetadata(Path.Combine(_library, name))
            Assert.Equal({"banner", "sale"}, record.Tags.ToArray())
            Assert.True(record.IsFavorite)
        Next
    End Sub

    <Fact>
    Public Sub Job13_CopyPathImgTagAndImage()
        WithLibrary("a.png")
        _env.Use(Sub(form)
                ShowFolder(form, _library)
                ClickTile(form, 0)
                Ui.Click(form, form.bbiAssetCopyPath)
                Assert.Equal(Path.Combine(_library, "a.png"), Clipboard.GetText())
                Ui.Click(form, form.bbiAssetCopyImgTag)
                Ui.WaitFor(Function() Clipboard.GetText().StartsWith("<img"), what:="the img tag")
                ' The tag's src is the bare file name, and its width and height are the image's
                ' 64×48.
                Assert.Equal("<img src=""a.png"" width=""64"" height=""48"" alt="""" loading=""lazy"">", Clipboard.GetText())
                Ui.Click(form, form.bbiAssetCopyImage)
                ' The exact status message confirms the image copy for a.png.
                Ui.WaitFor(Function() form.bsiStatusText.Caption = "画像をクリップボードへコピーしました: a.png", what:="the image copy")
            End Sub)
    End Sub
End Class
