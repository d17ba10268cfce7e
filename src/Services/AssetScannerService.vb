' Builds AssetItem records for image files and filters and sorts lists of them. Items come from
' one folder level or from the storage's favorites list, and each joins file-system facts with the
' tags, memo and favorite flag that LibraryStorageService holds for the full path. Subfolder
' listing serves folder navigation, skipping ignored names and system folders, and a cheaper check
' reports whether any such child exists. ApplyFilterAndSort then narrows an already built
' collection and orders it. Every path that builds an AssetItem first passes the extension test,
' and the labels from GetFormatLabel are what the format filter and keyword search compare
' against, so both label tables must stay in step.
Imports System.IO
Imports WebAssetVault.Models

Namespace Services
    Public Class AssetScannerService
        ''' <summary>
        ''' The set ignores case, so ".PNG" and ".png" both match; it also backs SupportedExtensions
        ''' and IsSupportedImageFile.
        ''' </summary>
        Private Shared ReadOnly _supportedExtensions As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            ".webp", ".avif", ".svg", ".png", ".jpg", ".jpeg", ".gif", ".bmp", ".ico"
        }
        ''' <summary>
        ''' Only a subfolder's Name is checked against this set, ignoring case, in both
        ''' EnumerateSubDirectories and HasSubDirectories.
        ''' </summary>
        Private Shared ReadOnly _ignoredDirectoryNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
            "$RECYCLE.BIN", "System Volume Information", ".git", "node_modules"
        }

        ''' <summary>
        ''' Hands out the same HashSet instance typed as a read-only collection.
        ''' </summary>
        Public Shared ReadOnly Property SupportedExtensions As IReadOnlyCollection(Of String)
            Get
                Return _supportedExtensions
            End Get
        End Property

        ''' <summary>
        ''' Only the last extension counts: "photo.png.bak" gives ".bak" and is rejected, and a name
        ''' with no dot gives an empty extension and returns False.
        ''' </summary>
        Public Shared Function IsSupportedImageFile(filePath As String) As Boolean
            If String.IsNullOrWhiteSpace(filePath) Then Return False
            Dim ext = Path.GetExtension(filePath)
            Return Not String.IsNullOrEmpty(ext) AndAlso _supportedExtensions.Contains(ext)
        End Function

        ''' <summary>
        ''' Expects the extension with its dot. ".jpg" and ".jpeg" both become "JPG", so they filter
        ''' and sort as one format. Other extensions fall back to uppercased text without leading
        ''' dots, so ".tiff" becomes "TIFF".
        ''' </summary>
        Public Shared Function GetFormatLabel(extension As String) As String
            If String.IsNullOrWhiteSpace(extension) Then Return String.Empty
            Select Case extension.ToLowerInvariant()
                Case ".webp" : Return "WEBP"
                Case ".avif" : Return "AVIF"
                Case ".svg" : Return "SVG"
                Case ".png" : Return "PNG"
                Case ".jpg", ".jpeg" : Return "JPG"
                Case ".gif" : Return "GIF"
                Case ".bmp" : Return "BMP"
                Case ".ico" : Return "ICO"
                Case Else : Return extension.TrimStart("."c).ToUpperInvariant()
            End Select
        End Function

        ''' <summary>
        ''' Reads only the top level of the folder, on a thread-pool task. A missing folder or a
        ''' failure caught when starting enumeration yields an empty list. Cancellation is checked
        ''' before each file and ends the task as canceled.
        ''' </summary>
        Public Function ScanDirectoryAsync(directoryPath As String, storage As LibraryStorageService, cancellationToken As Threading.CancellationToken) As Task(Of List(Of AssetItem))
            Return Task.Run(Function()
                                Dim result As New List(Of AssetItem)()
                                If String.IsNullOrWhiteSpace(directoryPath) OrElse Not Directory.Exists(directoryPath) Then Return result

                                Dim di As New DirectoryInfo(directoryPath)
                                Dim files As IEnumerable(Of FileInfo)
                                Try
                                    files = di.EnumerateFiles("*", SearchOption.TopDirectoryOnly)
                                Catch
                                    Return result
                                End Try

                                For Each fi In files
                                    cancellationToken.ThrowIfCancellationRequested()
                                    ' Files flagged System are skipped even when they have an
                                    ' image extension.
                                    If IsSupportedImageFile(fi.Name) AndAlso Not ((fi.Attributes And FileAttributes.System) = FileAttributes.System) Then
                                        Dim item = CreateAssetItem(fi, storage)
                                        If item IsNot Nothing Then result.Add(item)
                                    End If
                                Next
                                Return result
                            End Function, cancellationToken)
        End Function

        ''' <summary>
        ''' Paths come from storage, not from one folder, so results can span many directories.
        ''' Blank, unsupported or vanished paths are skipped silently, and a failure while reading
        ''' one file drops only that file.
        ''' </summary>
        Public Function ScanFavoritesAsync(storage As LibraryStorageService, cancellationToken As Threading.CancellationToken) As Task(Of List(Of AssetItem))
            Return Task.Run(Function()
                                Dim result As New List(Of AssetItem)()
                                If storage Is Nothing Then Return result

                                Dim favorites = storage.GetFavoriteFilePaths()
                                For Each filePath In favorites
                                    cancellationToken.ThrowIfCancellationRequested()
                                    If String.IsNullOrWhiteSpace(filePath) Then Continue For
                                    If Not IsSupportedImageFile(filePath) Then Continue For
                                    ' The extension test runs before File.Exists, so unsupported
                                    ' paths never touch the disk.
                                    If Not File.Exists(filePath) Then Continue For
                                    Try
                                        Dim fi As New FileInfo(filePath)
                                        Dim item = CreateAssetItem(fi, storage)
                                        If item IsNot Nothing Then result.Add(item)
                                    Catch
                                    End Try
                                Next
                                Return result
                            End Function, cancellationToken)
        End Function

        ''' <summary>
        ''' Synchronous single-file form of the same checks. It returns Nothing for a blank, missing
        ''' or unsupported path or when reading the file fails, so callers must test for Nothing.
        ''' </summary>
        Public Function CreateAssetItemFromPath(filePath As String, storage As LibraryStorageService) As AssetItem
            If String.IsNullOrWhiteSpace(filePath) Then Return Nothing
            If Not File.Exists(filePath) Then Return Nothing
            If Not IsSupportedImageFile(filePath) Then Return Nothing
            Try
                Dim fi As New FileInfo(filePath)
                Return CreateAssetItem(fi, storage)
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' With no storage or no metadata entry, the item is not a favorite and has an empty tag
        ''' list and an empty memo. Tags are copied into a new list, so later edits to the item's
        ''' list leave the metadata's list unchanged.
        ''' </summary>
        Private Function CreateAssetItem(fi As FileInfo, storage As LibraryStorageService) As AssetItem
            Dim fullPath = fi.FullName
            Dim metadata = If(storage IsNot Nothing, storage.GetMetadata(fullPath), Nothing)
            ' Lower-cased before labelling, so "Photo.JPEG" gives ".jpeg" and label "JPG".
            Dim ext = fi.Extension.ToLowerInvariant()
            Return New AssetItem() With {
                .FilePath = fullPath,
                .FileName = fi.Name,
                .DirectoryPath = If(fi.DirectoryName, String.Empty),
                .Extension = ext,
                .FormatLabel = GetFormatLabel(ext),
                .FileSizeBytes = fi.Length,
                .LastWriteTimeUtc = fi.LastWriteTimeUtc,
                .IsFavorite = If(metadata Is Nothing, False, metadata.IsFavorite),
                .Tags = If(metadata Is Nothing OrElse metadata.Tags Is Nothing, New List(Of String)(), New List(Of String)(metadata.Tags)),
                .Memo = If(metadata Is Nothing, String.Empty, metadata.Memo)
            }
        End Function

        ''' <summary>
        ''' Returns the navigable child folders, sorted by name in the current culture ignoring
        ''' case. A missing or blank path gives an empty list. Ignored names and System folders are
        ''' dropped, as are hidden folders whose name starts with a dot.
        ''' </summary>
        Public Function EnumerateSubDirectories(directoryPath As String) As List(Of DirectoryInfo)
            Dim result As New List(Of DirectoryInfo)()
            If String.IsNullOrWhiteSpace(directoryPath) OrElse Not Directory.Exists(directoryPath) Then
                Return result
            End If

            Try
                Dim di As New DirectoryInfo(directoryPath)
                For Each [sub] In di.EnumerateDirectories("*", SearchOption.TopDirectoryOnly)
                    If _ignoredDirectoryNames.Contains([sub].Name) Then Continue For
                    ' Skip system directories (e.g. System Volume Information)
                    If ([sub].Attributes And FileAttributes.System) = FileAttributes.System Then Continue For
                    ' Skip hidden directories whose names start with a dot
                    If ([sub].Attributes And FileAttributes.Hidden) = FileAttributes.Hidden AndAlso [sub].Name.StartsWith(".", StringComparison.Ordinal) Then Continue For
                    result.Add([sub])
                Next
            Catch
            End Try

            ' Sorting sits after the Try, so folders gathered before an enumeration failure are
            ' still returned, in order.
            result.Sort(Function(a, b) StringComparer.CurrentCultureIgnoreCase.Compare(a.Name, b.Name))
            Return result
        End Function

        ''' <summary>
        ''' Returns at the first child that is neither ignored nor System, so large folders need not
        ''' be fully listed; any enumeration failure answers False.
        ''' </summary>
        Public Function HasSubDirectories(directoryPath As String) As Boolean
            If String.IsNullOrWhiteSpace(directoryPath) OrElse Not Directory.Exists(directoryPath) Then Return False
            Try
                Dim info As New DirectoryInfo(directoryPath)
                For Each [sub] In info.EnumerateDirectories("*", SearchOption.TopDirectoryOnly)
                    If _ignoredDirectoryNames.Contains([sub].Name) Then Continue For
                    If ([sub].Attributes And FileAttributes.System) = FileAttributes.System Then Continue For
                    Return True
                Next
            Catch
                Return False
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Each active filter adds a lazy LINQ predicate, and all of them run together only at the
        ''' final ToList. An item must pass every active filter, applied in the order favorites,
        ''' format, size, tag, keywords. A null source gives an empty list.
        ''' </summary>
        Public Function ApplyFilterAndSort(source As IEnumerable(Of AssetItem),
                                           searchText As String,
                                           formatFilter As AssetFormatFilter,
                                           sizeFilter As SizeFilterMode,
                                           favoritesOnly As Boolean,
                                           selectedTag As String,
                                           sortField As SortField,
                                           descending As Boolean) As List(Of AssetItem)
            If source Is Nothing Then
                Return New List(Of AssetItem)()
            End If

            Dim query = source

            If favoritesOnly Then
                query = query.Where(Function(x) x.IsFavorite)
            End If

            ' The label from GetFormatFilterLabel is matched against each item's FormatLabel,
            ' ignoring case.
            If formatFilter <> AssetFormatFilter.All Then
                Dim formatLabel = GetFormatFilterLabel(formatFilter)
                query = query.Where(Function(x) String.Equals(x.FormatLabel, formatLabel, StringComparison.OrdinalIgnoreCase))
            End If

            ' Thresholds use 1024-byte kilobytes: AtLeast50KB keeps 51,200 bytes or more,
            ' AtLeast1MB keeps 1,048,576 or more, and Under200KB keeps fewer than 204,800. Any
            ' other mode adds no size filter.
            Select Case sizeFilter
                Case SizeFilterMode.AtLeast50KB
                    query = query.Where(Function(x) x.FileSizeBytes >= 50 * 1024)
                Case SizeFilterMode.AtLeast100KB
                    query = query.Where(Function(x) x.FileSizeBytes >= 100 * 1024)
                Case SizeFilterMode.AtLeast200KB
                    query = query.Where(Function(x) x.FileSizeBytes >= 200 * 1024)
                Case SizeFilterMode.AtLeast500KB
                    query = query.Where(Function(x) x.FileSizeBytes >= 500 * 1024)
                Case SizeFilterMode.AtLeast1MB
                    query = query.Where(Function(x) x.FileSizeBytes >= 1024 * 1024)
                Case SizeFilterMode.Under200KB
                    query = query.Where(Function(x) x.FileSizeBytes < 200 * 1024)
            End Select

            ' The selected tag is trimmed and must equal a whole tag, ignoring case; a partial
            ' match is not enough.
            If Not String.IsNullOrWhiteSpace(selectedTag) Then
                Dim tagKey = selectedTag.Trim()
                query = query.Where(Function(x) x.Tags IsNot Nothing AndAlso x.Tags.Any(Function(t) String.Equals(t, tagKey, StringComparison.OrdinalIgnoreCase)))
            End If

            If Not String.IsNullOrWhiteSpace(searchText) Then
                ' Splits on ASCII space and the ideographic space U+3000. Each keyword must occur
                ' in the file name, tags text, memo or format label, ignoring case. For example,
                ' "logo png" keeps "logo_main.png" because both words occur in its file name.
                Dim keywords = searchText.Trim().Split({" "c, ChrW(&H3000)}, StringSplitOptions.RemoveEmptyEntries)
                If keywords.Length > 0 Then
                    query = query.Where(Function(x)
                                            For Each token In keywords
                                                If x.FileName.IndexOf(token, StringComparison.OrdinalIgnoreCase) < 0 AndAlso
                                                   x.TagsText.IndexOf(token, StringComparison.OrdinalIgnoreCase) < 0 AndAlso
                                                   x.Memo.IndexOf(token, StringComparison.OrdinalIgnoreCase) < 0 AndAlso
                                                   x.FormatLabel.IndexOf(token, StringComparison.OrdinalIgnoreCase) < 0 Then
                                                    Return False
                                                End If
                                            Next
                                            Return True
                                        End Function)
                End If
            End If

            Dim ordered As IOrderedEnumerable(Of AssetItem)
            ' SortField.LastWriteTime, FileSize and Format pick their own key; every other value
            ' sorts by file name in the current culture.
            Select Case sortField
                Case SortField.LastWriteTime
                    ordered = If(descending, query.OrderByDescending(Function(x) x.LastWriteTimeUtc), query.OrderBy(Function(x) x.LastWriteTimeUtc))
                Case SortField.FileSize
                    ordered = If(descending, query.OrderByDescending(Function(x) x.FileSizeBytes), query.OrderBy(Function(x) x.FileSizeBytes))
                Case SortField.Format
                    ordered = If(descending, query.OrderByDescending(Function(x) x.FormatLabel, StringComparer.OrdinalIgnoreCase), query.OrderBy(Function(x) x.FormatLabel, StringComparer.OrdinalIgnoreCase))
                Case Else
                    ordered = If(descending, query.OrderByDescending(Function(x) x.FileName, StringComparer.CurrentCultureIgnoreCase), query.OrderBy(Function(x) x.FileName, StringComparer.CurrentCultureIgnoreCase))
            End Select

            ' An ascending file-name order breaks ties whatever the direction. Two files of equal
            ' size in a size-descending sort therefore stay alphabetical.
            Return ordered.ThenBy(Function(x) x.FileName, StringComparer.CurrentCultureIgnoreCase).ToList()
        End Function

        ''' <summary>
        ''' Gives the label text GetFormatLabel produces for each format; All and any unlisted value
        ''' return an empty string.
        ''' </summary>
        Private Shared Function GetFormatFilterLabel(filter As AssetFormatFilter) As String
            Select Case filter
                Case AssetFormatFilter.WebP : Return "WEBP"
                Case AssetFormatFilter.Avif : Return "AVIF"
                Case AssetFormatFilter.Svg : Return "SVG"
                Case AssetFormatFilter.Png : Return "PNG"
                Case AssetFormatFilter.Jpg : Return "JPG"
                Case AssetFormatFilter.Gif : Return "GIF"
                Case AssetFormatFilter.Bmp : Return "BMP"
                Case AssetFormatFilter.Ico : Return "ICO"
                Case Else : Return String.Empty
            End Select
        End Function
    End Class
End Namespace
