Imports ImageMagick

''' <summary>
''' All four classes share the "App" collection, so xUnit runs them one at a time; this matters
''' because the explorer test changes PATH for the whole process.
''' </summary>
<Collection("App")>
Public Class ScannerTests
    ''' <summary>
    ''' xUnit builds a new instance per test, so each test scans its own empty temp folder.
    ''' </summary>
    Private ReadOnly _dir As String = NewTempDir()
    Private ReadOnly _scanner As New AssetScannerService()

    <Fact>
    Public Async Function ScanListsSupportedFilesWithTheirMetadata() As Task
        ' The folder gets two supported images, a text file, a plain subfolder and node_modules;
        ' the asserts expect only the images back and only "sub" as a subfolder.
        WritePng(Path.Combine(_dir, "a.png"), 10, 10)
        WriteSvg(Path.Combine(_dir, "b.svg"), 10, 10)
        File.WriteAllText(Path.Combine(_dir, "notes.txt"), "x")
        Directory.CreateDirectory(Path.Combine(_dir, "sub"))
        Directory.CreateDirectory(Path.Combine(_dir, "node_modules"))
        ' Metadata sits in its own data folder, keyed by full path, which is how the scan attaches
        ' "logo" to a.png.
        Dim storage As New LibraryStorageService(NewTempDir())
        storage.SetTags(Path.Combine(_dir, "a.png"), {"logo"})

        Dim items = Await _scanner.ScanDirectoryAsync(_dir, storage, CancellationToken.None)

        Assert.Equal({"a.png", "b.svg"}, items.Select(Function(i) i.FileName).OrderBy(Function(n) n).ToArray())
        Assert.Equal({"logo"}, items.First(Function(i) i.FileName = "a.png").Tags.ToArray())
        Assert.Equal("SVG", items.First(Function(i) i.FileName = "b.svg").FormatLabel)
        Assert.Equal({"sub"}, _scanner.EnumerateSubDirectories(_dir).Select(Function(d) d.Name).ToArray())
    End Function

    ''' <summary>
    ''' No file is written; the label comes from the scanner's own GetFormatLabel, and the write
    ''' time is a fixed base plus the minutes, so time sorting is predictable.
    ''' </summary>
    Private Shared Function Item(name As String, size As Long, Optional tags As String() = Nothing, Optional favorite As Boolean = False, Optional memo As String = "", Optional minutes As Integer = 0) As AssetItem
        Dim ext = Path.GetExtension(name)
        Return New AssetItem With {.FileName = name, .Extension = ext, .FormatLabel = AssetScannerService.GetFormatLabel(ext), .FileSizeBytes = size,
                                   .Tags = If(tags, {}).ToList(), .IsFavorite = favorite, .Memo = memo, .LastWriteTimeUtc = New Date(2026, 1, 1).AddMinutes(minutes)}
    End Function

    <Fact>
    Public Sub FiltersNarrowAndSortOrders()
        ' Sizes of 300 KB, 10 KB, 60 KB and 2 MB put b.png and d.svg on the 200 KB-or-more side;
        ' the minute offsets are b=1, a=3, c=2, d=0.
        Dim items = {
            Item("b.png", 300 * 1024, {"hero"}, minutes:=1),
            Item("a.jpeg", 10 * 1024, favorite:=True, memo:="top banner", minutes:=3),
            Item("c.webp", 60 * 1024, {"Hero", "lp"}, minutes:=2),
            Item("d.svg", 2 * 1024 * 1024)
        }
        Dim names = Function(list As List(Of AssetItem)) String.Join(",", list.Select(Function(i) i.FileName))

        Assert.Equal("a.jpeg", names(_scanner.ApplyFilterAndSort(items, "", AssetFormatFilter.Jpg, SizeFilterMode.All, False, "", SortField.FileName, False)))
        Assert.Equal("b.png,d.svg", names(_scanner.ApplyFilterAndSort(items, "", AssetFormatFilter.All, SizeFilterMode.AtLeast200KB, False, "", SortField.FileName, False)))
        Assert.Equal("a.jpeg,c.webp", names(_scanner.ApplyFilterAndSort(items, "", AssetFormatFilter.All, SizeFilterMode.Under200KB, False, "", SortField.FileName, False)))
        ' The padded tag value is trimmed and compared ignoring case, so it matches both "hero"
        ' and "Hero".
        Assert.Equal("b.png,c.webp", names(_scanner.ApplyFilterAndSort(items, "", AssetFormatFilter.All, SizeFilterMode.All, False, " HERO ", SortField.FileName, False)))
        Assert.Equal("a.jpeg", names(_scanner.ApplyFilterAndSort(items, "", AssetFormatFilter.All, SizeFilterMode.All, True, "", SortField.FileName, False)))
        ' Every keyword must match one of name, tags, memo or format.
        Assert.Equal("a.jpeg", names(_scanner.ApplyFilterAndSort(items, "banner　jpg", AssetFormatFilter.All, SizeFilterMode.All, False, "", SortField.FileName, False)))
        ' No name, memo or format label holds "lp", so this match comes from c.webp's tags.
        Assert.Equal("c.webp", names(_scanner.ApplyFilterAndSort(items, "lp", AssetFormatFilter.All, SizeFilterMode.All, False, "", SortField.FileName, False)))

        Assert.Equal("d.svg,b.png,c.webp,a.jpeg", names(_scanner.ApplyFilterAndSort(items, "", AssetFormatFilter.All, SizeFilterMode.All, False, "", SortField.FileSize, True)))
        Assert.Equal("a.jpeg,c.webp,b.png,d.svg", names(_scanner.ApplyFilterAndSort(items, "", AssetFormatFilter.All, SizeFilterMode.All, False, "", SortField.LastWriteTime, True)))
        ' This sorts by format label rather than by name, so d.svg precedes c.webp.
        Assert.Equal("a.jpeg,b.png,d.svg,c.webp", names(_scanner.ApplyFilterAndSort(items, "", AssetFormatFilter.All, SizeFilterMode.All, False, "", SortField.Format, False)))
    End Sub
End Class

<Collection("App")>
Public Class StorageTests
    <Fact>
    Public Sub LibrariesInboxAndMetadataSurviveARestart()
        ' The data folder holds the saved files, while library and inbox are only paths in the
        ' config; a.png is never created, because metadata needs only the path.
        Dim dataDir = NewTempDir()
        Dim library = NewTempDir()
        Dim inbox = NewTempDir()
        Dim file = Path.Combine(library, "a.png")
        Dim storage As New LibraryStorageService(dataDir)
        Assert.True(storage.AddLibraryFolder(library))
        ' A trailing separator still counts as the same folder, so the second add is refused.
        Assert.False(storage.AddLibraryFolder(library & Path.DirectorySeparatorChar))
        ' Config edits need SaveConfig, while the tag, memo and favorite setters reach the
        ' reloaded instance with no explicit save.
        storage.Config.InboxPath = inbox
        storage.SaveConfig()
        ' Tags are trimmed, empty ones are dropped, and repeats that differ only in case are
        ' removed, keeping the first spelling: " Logo", "logo", "", "Icon" gives Logo, Icon.
        storage.SetTags(file, {" Logo", "logo", "", "Icon"})
        storage.SetMemo(file, " hero image ")
        storage.SetFavorite(file, True)

        Dim reloaded As New LibraryStorageService(dataDir)
        Assert.Equal(inbox, reloaded.EnsureDefaultInboxDirectory())
        Assert.Equal({library}, reloaded.Config.Libraries.Select(Function(l) l.Path).ToArray())
        Dim record = reloaded.GetMetadata(file)
        Assert.Equal({"Logo", "Icon"}, record.Tags.ToArray())
        Assert.Equal("hero image", record.Memo)
        Assert.Equal({file}, reloaded.GetFavoriteFilePaths().ToArray())
        Assert.Equal({"Icon", "Logo"}, reloaded.GetAllDistinctTags().ToArray())

        Assert.True(reloaded.RemoveLibraryFolder(library))
        Assert.Empty(New LibraryStorageService(dataDir).Config.Libraries)
    End Sub

    <Fact>
    Public Sub ACorruptSettingsFileIsSetAsideAndDefaultsUsed()
        Dim dataDir = NewTempDir()
        ' Both files are unparsable, so each is set aside as a .bak file (hence two), and an empty
        ' config with no metadata is used.
        File.WriteAllText(Path.Combine(dataDir, "library-settings.json"), "{ not json")
        File.WriteAllText(Path.Combine(dataDir, "asset-metadata.json"), "[[[")
        Dim storage As New LibraryStorageService(dataDir)
        Assert.Empty(storage.Config.Libraries)
        Assert.Empty(storage.GetFavoriteFilePaths())
        Assert.Equal(2, Directory.GetFiles(dataDir, "*.bak").Length)
    End Sub

    <Fact>
    Public Sub MetadataFollowsMovedFilesAndFolders()
        Dim storage As New LibraryStorageService(NewTempDir())
        Dim root = NewTempDir()
        Dim a = Path.Combine(root, "a.png"), b = Path.Combine(root, "b.png")
        storage.SetTags(a, {"first"})
        storage.SetTags(b, {"second"})
        ' A swap keeps both records.
        storage.RelocateFilesMetadata({New RenamePair With {.OldPath = a, .NewPath = b}, New RenamePair With {.OldPath = b, .NewPath = a}})
        ' Both moves are applied as one batch, so the two records trade places and neither is
        ' lost.
        Assert.Equal("second", storage.GetMetadata(a).Tags.Single())
        Assert.Equal("first", storage.GetMetadata(b).Tags.Single())

        Dim moved = Path.Combine(NewTempDir(), "moved")
        ' The target folder is never created; the record under root is re-keyed to it, and the old
        ' key no longer resolves.
        storage.RelocateDirectoryMetadata(root, moved)
        Assert.Null(storage.GetMetadata(a))
        Assert.Equal("second", storage.GetMetadata(Path.Combine(moved, "a.png")).Tags.Single())
        storage.RemoveDirectoryMetadata(moved)
        Assert.Null(storage.GetMetadata(Path.Combine(moved, "a.png")))
    End Sub

    <Fact>
    Public Sub TagInputIsSplitOnEveryDelimiter()
        ' Spaces, '#', ';', the ideographic comma and ',' all split the input; '#' is dropped,
        ' empty pieces vanish, and "Logo" goes as a case-insensitive repeat of "logo".
        Assert.Equal({"logo", "icon", "バナー"}, LibraryStorageService.ParseTagsInput("#logo #icon; Logo、バナー,").ToArray())
        Assert.Empty(LibraryStorageService.ParseTagsInput("  "))
    End Sub
End Class

<Collection("App")>
Public Class ThumbnailServiceTests
    <Fact>
    Public Async Function ThumbnailsAreCachedOnDiskAndCanBeForgottenAndCleared() As Task
        Dim cacheDir = Path.Combine(NewTempDir(), "ThumbCache")
        Dim file = WriteMagick(Path.Combine(NewTempDir(), "a.webp"), 600, 300, MagickFormat.WebP)
        Dim info As New FileInfo(file)
        Dim first As New ThumbnailService(cacheDir)
        Try
            ' Entries are keyed by path, length and write time, so each lookup below passes the
            ' same three values.
            Dim r1 = Await first.GetThumbnailAsync(file, info.Length, info.LastWriteTimeUtc, CancellationToken.None)
            Assert.True(r1.Success, r1.ErrorMessage)
            Assert.Equal(600, r1.SourceWidth)
            Assert.True(first.GetDiskCacheSizeBytes() > 0)
        Finally
            first.Dispose()
        End Try
        ' A fresh instance has an empty memory cache, so this hit can only come from the file the
        ' first instance wrote.
        Dim second As New ThumbnailService(cacheDir)
        Try
            Dim r2 = Await second.GetThumbnailAsync(file, info.Length, info.LastWriteTimeUtc, CancellationToken.None)
            Assert.True(r2.FromDiskCache)
            Dim dims As ImageDimensions
            ' The disk hit was also put in memory; dims receives the dimensions through the ByRef
            ' argument.
            Assert.NotNull(second.TryGetMemoryThumbnail(file, info.Length, info.LastWriteTimeUtc, dims))
            second.InvalidateFile(file)
            Assert.Null(second.TryGetMemoryThumbnail(file, info.Length, info.LastWriteTimeUtc, dims))
            Assert.True(Await second.ClearDiskCacheAsync() >= 2)
            Assert.Equal(0, second.GetDiskCacheSizeBytes())
        Finally
            second.Dispose()
        End Try
    End Function
End Class

<Collection("App")>
Public Class ExplorerStandInTests
    <Fact>
    Public Sub RevealAndOpenFolderReachTheFileManager()
        Dim log = Path.Combine(NewTempDir(), "open.log")
        ' Five levels up from the test output folder is a stubs/bin folder; putting it first on
        ' PATH means its explorer.exe is found before the system one.
        Dim standIns = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "bin"))
        Environment.SetEnvironmentVariable("PATH", standIns & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("WEBASSETVAULT_OPEN_LOG", log)
        Dim dir = NewTempDir()
        Dim file = WritePng(Path.Combine(dir, "a.png"), 4, 4)

        WebMarkupHelper.OpenInExplorerSelect(file)
        ' For a missing file the helper opens the containing folder, which is why the plain folder
        ' line is expected twice.
        WebMarkupHelper.OpenInExplorerSelect(Path.Combine(dir, "gone.png"))
        WebMarkupHelper.OpenFolderInExplorer(dir)

        ' The launches run as separate processes, so the test polls until all three lines are in.
        Ui.WaitFor(Function() IO.File.Exists(log) AndAlso IO.File.ReadAllLines(log).Length = 3, what:="three log lines")
        Dim lines = IO.File.ReadAllLines(log)
        Assert.Contains("explorer.exe: /select," & file, lines)
        Assert.Equal(2, lines.Count(Function(l) l = "explorer.exe: " & dir))
    End Sub
End Class
