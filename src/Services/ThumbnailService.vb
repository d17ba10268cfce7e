' Produces fixed-resolution thumbnails for image files and serves them through three tiers: an
' in-memory LRU of PNG byte arrays, an on-disk cache of PNG files with width/height sidecar files,
' and a fresh decode through the injected decoder. GetThumbnailAsync checks memory first, then
' shares one LoadOrGeneratePayloadAsync task per cache key through _inFlightTasks; that task reads
' disk or decodes while holding a semaphore that caps parallel work. Every tier stores PNG bytes,
' and each Bitmap handed out is decoded per call, so the caller owns it. The disk cache is pruned
' by last access time in the background at startup and after every hundredth write.
Option Strict On
Option Explicit On

Imports System.Collections.Concurrent
Imports System.Diagnostics.CodeAnalysis
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports WebAssetVault.Models

Namespace Services

    ''' <summary>
    ''' サムネイル生成、ディスクキャッシュ、メモリ LRU、並列抑制を担当するサービスです。
    ''' </summary>
    Public Class ThumbnailService
        Implements IThumbnailService

        ''' <summary>
        ''' ディスクキャッシュ用の基準解像度です。
        ''' </summary>
        Public Const DiskCacheBaseResolution As Integer = 256

        ''' <summary>
        ''' メモリ LRU に保持する最大件数です。
        ''' </summary>
        Private Const MaxMemoryCacheEntries As Integer = 800


        ''' <summary>
        ''' ディスクキャッシュの最大容量（500MB）です。
        ''' </summary>
        Private Const MaxDiskCacheBytes As Long = 500L * 1024L * 1024L


        ''' <summary>
        ''' Supplies thumbnail, preview and dimension decoding; it is only reached after the memory
        ''' and disk tiers miss, or for previews and dimensions, which are never cached here.
        ''' </summary>
        Private ReadOnly _decoder As IImageDecoder

        ''' <summary>
        ''' Root of the disk cache; files live one level down in two-character subfolders named by
        ''' the key prefix.
        ''' </summary>
        Private ReadOnly _diskCacheDir As String

        ''' <summary>
        ''' Limits how many disk reads and decodes run at once; its count is fixed in the
        ''' constructor and released in LoadOrGeneratePayloadAsync's Finally block.
        ''' </summary>
        Private ReadOnly _decodeGate As SemaphoreSlim

        ''' <summary>
        ''' Guards _memoryMap and _memoryLru together, because every LRU operation must change both
        ''' structures as one step.
        ''' </summary>
        Private ReadOnly _memoryLock As New Object

        ''' <summary>
        ''' Maps a cache key to its node in _memoryLru, giving constant-time lookup; the map and the
        ''' list always hold the same set of payloads.
        ''' </summary>
        Private ReadOnly _memoryMap As Dictionary(Of String, LinkedListNode(Of MemoryCachePayload))

        ''' <summary>
        ''' Ordered from most recently used at the head to least recently used at the tail; eviction
        ''' removes from the tail.
        ''' </summary>
        Private ReadOnly _memoryLru As LinkedList(Of MemoryCachePayload)

        ''' <summary>
        ''' Holds the running load task for each key so concurrent requests for the same thumbnail
        ''' await one disk read or decode instead of repeating it.
        ''' </summary>
        Private ReadOnly _inFlightTasks As ConcurrentDictionary(Of String, Task(Of MemoryCachePayload))

        ''' <summary>
        ''' Set once by Dispose; GetThumbnailAsync checks it and returns a failure result instead of
        ''' touching the disposed semaphore.
        ''' </summary>
        Private _disposed As Boolean = False
        ''' <summary>
        ''' Incremented with Interlocked on each successful disk write; every multiple of 100
        ''' triggers a background size check.
        ''' </summary>
        Private _diskWriteCounter As Integer = 0

        ''' <summary>
        ''' PNG バイト列の生存確認に使うシグネチャです。
        ''' </summary>
        Private Shared ReadOnly PngSignature As Byte() = New Byte() {137, 80, 78, 71, 13, 10, 26, 10}

        ''' <summary>
        ''' PNG バイト列の完了確認に使う IEND trailer です。
        ''' </summary>
        Private Shared ReadOnly PngIendTrailer As Byte() = New Byte() {73, 69, 78, 68, &HAE, &H42, &H60, &H82}

        ''' <summary>
        ''' Passing Nothing for customDecoder falls back to CompositeImageDecoder; the directory is
        ''' created at once so later writes only need the subfolder.
        ''' </summary>
        Public Sub New(diskCacheDirectory As String, Optional customDecoder As IImageDecoder = Nothing)
            _decoder = If(customDecoder, New CompositeImageDecoder())
            _diskCacheDir = diskCacheDirectory
            _inFlightTasks = New ConcurrentDictionary(Of String, Task(Of MemoryCachePayload))(StringComparer.Ordinal)
            _memoryMap = New Dictionary(Of String, LinkedListNode(Of MemoryCachePayload))(StringComparer.Ordinal)
            _memoryLru = New LinkedList(Of MemoryCachePayload)()

            ' CreateDirectory succeeds silently if the folder already exists.
            IO.Directory.CreateDirectory(_diskCacheDir)

            ' Half the processor count, clamped to the range 2 to 4: 16 cores give 4, 6 cores give
            ' 3, and 2 cores give 1, which is raised to 2.
            Dim maxConcurrency As Integer = Math.Max(2, Math.Min(4, Environment.ProcessorCount \ 2))
            ' Initial and maximum counts match, so a Release without a matching Wait would throw
            ' rather than widen the limit.
            _decodeGate = New SemaphoreSlim(maxConcurrency, maxConcurrency)

            ' 起動時にバックグラウンドで容量制限を適用する
            Task.Run(AddressOf EnforceDiskCacheLimitSafe)
        End Sub


        ''' <summary>
        ''' 画像デコーダーを返します。
        ''' </summary>
        Public ReadOnly Property Decoder As IImageDecoder Implements IThumbnailService.Decoder
            Get
                Return _decoder
            End Get
        End Property

        ''' <summary>
        ''' ディスクキャッシュディレクトリを返します。
        ''' </summary>
        Public ReadOnly Property DiskCacheDirectory As String Implements IThumbnailService.DiskCacheDirectory
            Get
                Return _diskCacheDir
            End Get
        End Property

        ''' <summary>
        ''' メモリキャッシュのみを同期的に確認します。
        ''' </summary>
        Public Function TryGetMemoryThumbnail(filePath As String, fileSizeBytes As Long, lastWriteTimeUtc As Date, ByRef dimensions As ImageDimensions) As Bitmap Implements IThumbnailService.TryGetMemoryThumbnail
            ' Dimensions are cleared first so a miss leaves the ByRef argument empty rather than
            ' holding stale data.
            dimensions = ImageDimensions.Empty
            ' Uses the same key formula as GetThumbnailAsync, so only entries produced at the
            ' 256-pixel base resolution can be hit here.
            Dim cacheKey = ComputeCacheKey(filePath, fileSizeBytes, lastWriteTimeUtc, DiskCacheBaseResolution)
            ' A hit also moves the entry to the head of the LRU, so a synchronous probe counts as
            ' a use.
            Dim memoryPayload = TryGetFromMemoryLru(cacheKey)
            If memoryPayload Is Nothing OrElse memoryPayload.PngBytes Is Nothing Then Return Nothing

            ' The format label comes from the file extension, not from the cached bytes, since the
            ' payload stores only pixels and source size.
            dimensions = New ImageDimensions() With {
                .Width = memoryPayload.SourceWidth,
                .Height = memoryPayload.SourceHeight,
                .FormatName = AssetScannerService.GetFormatLabel(Path.GetExtension(filePath))
            }
            ' Decoding can still fail and return Nothing even after a memory hit.
            Return CreateBitmapFromPngBytes(memoryPayload.PngBytes)
        End Function

        ''' <summary>
        ''' メモリ LRU、ディスクキャッシュ、デコードの順でサムネイルを取得します。同一キーの処理は共有されます。
        ''' </summary>
        Public Async Function GetThumbnailAsync(filePath As String, fileSizeBytes As Long, lastWriteTimeUtc As Date, cancellationToken As Threading.CancellationToken) As Task(Of ThumbnailResult) Implements IThumbnailService.GetThumbnailAsync
            ' Checked before any cache access because Dispose has already released the semaphore
            ' and cleared the LRU.
            If _disposed Then
                Return ThumbnailResult.CreateFailure(filePath, "サムネイルサービスは終了済みです。")
            End If

            cancellationToken.ThrowIfCancellationRequested()
            ' The key combines path, size and last write time, so an edited file gets a new key
            ' and old entries simply stop being hit.
            Dim cacheKey = ComputeCacheKey(filePath, fileSizeBytes, lastWriteTimeUtc, DiskCacheBaseResolution)
            Dim memoryPayload = TryGetFromMemoryLru(cacheKey)
            ' A payload whose bytes fail to decode is not treated as a hit; control falls through
            ' to the shared disk or decode path.
            If memoryPayload IsNot Nothing AndAlso memoryPayload.PngBytes IsNot Nothing Then
                Dim memoryBitmap = CreateBitmapFromPngBytes(memoryPayload.PngBytes)
                If memoryBitmap IsNot Nothing Then
                    Return New ThumbnailResult() With {
                        .FilePath = filePath,
                        .ImageData = memoryBitmap,
                        .SourceWidth = memoryPayload.SourceWidth,
                        .SourceHeight = memoryPayload.SourceHeight,
                        .FromMemoryCache = True,
                        .Success = True
                    }
                End If
            End If

            ' Set through the callback only by the load started for this call; a caller that joins
            ' a task created by another request keeps False.
            Dim fromDisk As Boolean = False
            ' The factory runs only when no task is registered for the key, so the shared task
            ' carries the first caller's cancellation token.
            Dim payloadTask = _inFlightTasks.GetOrAdd(cacheKey, Function(key As String) LoadOrGeneratePayloadAsync(key, filePath, cancellationToken, Sub(hitDisk As Boolean) fromDisk = hitDisk))

            Try
                Dim payload As MemoryCachePayload = Nothing
                Dim retryWithOwnToken As Boolean = False
                Try
                    ' ConfigureAwait(False) keeps the continuation off the caller's
                    ' synchronization context.
                    payload = Await payloadTask.ConfigureAwait(False)
                Catch ex As OperationCanceledException When Not cancellationToken.IsCancellationRequested
                    ' 共有中の処理が他の呼び出し元の都合で取り消された場合は自分の処理として再実行する
                    retryWithOwnToken = True
                End Try

                ' Retry happens when the shared task was cancelled through another caller's token
                ' while this caller's own token is still live.
                If retryWithOwnToken Then
                    ' The cancelled task is removed first so later callers do not join it; the
                    ' retry runs directly and is not registered in _inFlightTasks.
                    RemoveInFlightIfSame(cacheKey, payloadTask)
                    payload = Await LoadOrGeneratePayloadAsync(cacheKey, filePath, cancellationToken, Sub(hitDisk As Boolean) fromDisk = hitDisk).ConfigureAwait(False)
                End If

                ' Even if the load finished, a cancellation requested meanwhile wins and surfaces
                ' as OperationCanceledException.
                cancellationToken.ThrowIfCancellationRequested()
                ' Nothing means the source file was missing, the decode failed, or the disk entry
                ' was unusable and could not be regenerated.
                If payload Is Nothing OrElse payload.PngBytes Is Nothing Then
                    Return ThumbnailResult.CreateFailure(filePath, "サムネイルを生成できませんでした。")
                End If

                ' A fresh Bitmap is decoded from the shared bytes so concurrent callers never
                ' share one GDI+ object.
                Dim thumbnailBitmap = CreateBitmapFromPngBytes(payload.PngBytes)
                If thumbnailBitmap Is Nothing Then
                    Return ThumbnailResult.CreateFailure(filePath, "サムネイル画像の展開に失敗しました。")
                End If

                Return New ThumbnailResult() With {
                    .FilePath = filePath,
                    .ImageData = thumbnailBitmap,
                    .SourceWidth = payload.SourceWidth,
                    .SourceHeight = payload.SourceHeight,
                    .FromDiskCache = fromDisk,
                    .Success = True
                }
            Catch ex As OperationCanceledException
                ' Cancellation is rethrown rather than converted to a failure result so callers
                ' can tell the two apart.
                Throw
            Catch ex As Exception
                ' Any other exception, including ones from the decoder or the shared task, becomes
                ' a failure result carrying its message.
                Return ThumbnailResult.CreateFailure(filePath, ex.Message)
            Finally
                ' Only a finished task is removed, and only if the key still maps to that same
                ' instance, so a newer task registered for the key survives.
                If payloadTask.IsCompleted Then
                    RemoveInFlightIfSame(cacheKey, payloadTask)
                End If
            End Try
        End Function

        ''' <summary>
        ''' Removes the entry only when both key and task match, giving a compare-and-remove on the
        ''' concurrent dictionary.
        ''' </summary>
        Private Sub RemoveInFlightIfSame(key As String, expectedTask As Task(Of MemoryCachePayload))
            Dim pair = New KeyValuePair(Of String, Task(Of MemoryCachePayload))(key, expectedTask)
            ' The ICollection view is needed because its Remove(KeyValuePair) overload checks the
            ' value as well as the key atomically.
            Dim inFlightCollection As ICollection(Of KeyValuePair(Of String, Task(Of MemoryCachePayload))) = _inFlightTasks
            inFlightCollection.Remove(pair)
        End Sub

        ''' <summary>
        ''' 並列度制御のもとでディスクキャッシュを読み込み、なければサムネイルを生成して保存します。
        ''' </summary>
        Private Async Function LoadOrGeneratePayloadAsync(cacheKey As String, filePath As String, cancellationToken As Threading.CancellationToken, onDiskHitFlag As Action(Of Boolean)) As Task(Of MemoryCachePayload)
            ' Tracks whether WaitAsync actually succeeded, so a cancellation thrown while waiting
            ' does not cause a Release with no matching Wait.
            Dim gateEntered As Boolean = False
            Try
                ' Disk reads happen inside the gate too, so they count against the same
                ' concurrency limit as decodes.
                Await _decodeGate.WaitAsync(cancellationToken).ConfigureAwait(False)
                gateEntered = True
                ' Checked again after acquiring the gate because the token may have been cancelled
                ' while this call was queued.
                cancellationToken.ThrowIfCancellationRequested()

                ' A disk hit is promoted into memory so the next request is served by the LRU
                ' without entering the gate.
                Dim diskPayload = TryLoadFromDiskCache(cacheKey, filePath)
                If diskPayload IsNot Nothing Then
                    onDiskHitFlag(True)
                    PutIntoMemoryLru(diskPayload)
                    Return diskPayload
                End If

                ' A deleted or moved source yields Nothing, which GetThumbnailAsync reports as a
                ' failure; no placeholder is cached.
                If Not IO.File.Exists(filePath) Then
                    Return Nothing
                End If

                ' The decoder is asked for at most the 256-pixel base resolution, matching the
                ' resolution baked into the cache key.
                Dim decodedBitmap As DecodedBitmapResult = _decoder.DecodeThumbnail(filePath, DiskCacheBaseResolution, cancellationToken)
                If Not decodedBitmap.Success OrElse decodedBitmap.ImageData Is Nothing Then
                    Return Nothing
                End If

                Dim pngBytes As Byte()
                ' The decoded bitmap is disposed once encoded; only the PNG bytes live on in the
                ' caches.
                Using thumbnailBitmap As Bitmap = decodedBitmap.ImageData
                    Using pngStream As New MemoryStream()
                        thumbnailBitmap.Save(pngStream, ImageFormat.Png)
                        pngBytes = pngStream.ToArray()
                    End Using
                End Using

                ' NormalizedFilePath is stored so InvalidateFile can find every entry for a path
                ' without recomputing hashes.
                Dim payload = New MemoryCachePayload() With {
                    .Key = cacheKey,
                    .NormalizedFilePath = LibraryStorageService.NormalizePathKey(filePath),
                    .PngBytes = pngBytes,
                    .SourceWidth = decodedBitmap.SourceWidth,
                    .SourceHeight = decodedBitmap.SourceHeight
                }
                ' Written to disk before memory; a disk failure is swallowed, so the payload still
                ' reaches the LRU and the caller.
                SaveToDiskCacheSafe(payload)
                PutIntoMemoryLru(payload)
                Return payload
            Finally
                If gateEntered Then
                    ' Released in Finally so exceptions and cancellations from disk or decoder
                    ' still free the slot.
                    _decodeGate.Release()
                End If
            End Try
        End Function

        ''' <summary>
        ''' プレビュー用のフル解像度画像を並列度制御付きで生成します。
        ''' </summary>
        Public Function DecodePreviewAsync(filePath As String, maxSidePixels As Integer, cancellationToken As Threading.CancellationToken) As Task(Of ThumbnailResult) Implements IThumbnailService.DecodePreviewAsync
            ' Runs on the thread pool and does not touch the memory LRU, the disk cache or
            ' in-flight sharing; every call decodes again.
            Return Task.Run(Of ThumbnailResult)(Function()
                                                    cancellationToken.ThrowIfCancellationRequested()
                                                    ' A missing or blank path fails before the decoder
                                                    ' is called, so the decoder only sees existing
                                                    ' files.
                                                    If String.IsNullOrWhiteSpace(filePath) OrElse Not IO.File.Exists(filePath) Then
                                                        Return ThumbnailResult.CreateFailure(filePath, "画像ファイルが見つかりません。")
                                                    End If

                                                    Dim decodedBitmap As DecodedBitmapResult = _decoder.DecodePreview(filePath, maxSidePixels, cancellationToken)
                                                    If Not decodedBitmap.Success OrElse decodedBitmap.ImageData Is Nothing Then
                                                        ' The decoder's own error message is passed through
                                                        ' unchanged.
                                                        Return ThumbnailResult.CreateFailure(filePath, decodedBitmap.ErrorMessage)
                                                    End If

                                                    ' The preview bitmap is handed to the caller as is;
                                                    ' this class keeps no reference to it.
                                                    Return New ThumbnailResult() With {
                                                        .FilePath = filePath,
                                                        .ImageData = decodedBitmap.ImageData,
                                                        .SourceWidth = decodedBitmap.SourceWidth,
                                                        .SourceHeight = decodedBitmap.SourceHeight,
                                                        .Success = True
                                                    }
                                                End Function, cancellationToken)
        End Function

        ''' <summary>
        ''' 画像の元寸法のみを取得します。
        ''' </summary>
        Public Function GetDimensionsAsync(filePath As String, cancellationToken As Threading.CancellationToken) As Task(Of ImageDimensions) Implements IThumbnailService.GetDimensionsAsync
            Return Task.Run(Of ImageDimensions)(Function()
                                                    cancellationToken.ThrowIfCancellationRequested()
                                                    ' Missing files give ImageDimensions.Empty rather
                                                    ' than an exception.
                                                    If String.IsNullOrWhiteSpace(filePath) OrElse Not IO.File.Exists(filePath) Then Return ImageDimensions.Empty
                                                    Return _decoder.ReadImageDimensions(filePath)
                                                End Function, cancellationToken)
        End Function

        ''' <summary>
        ''' 指定ファイルに関連するキャッシュをすべて無効化します。
        ''' </summary>
        Public Sub InvalidateFile(filePath As String) Implements IThumbnailService.InvalidateFile
            ' Matching uses the normalized path, the same form stored in each payload's
            ' NormalizedFilePath.
            Dim normalizedPath = LibraryStorageService.NormalizePathKey(filePath)
            ' An empty normalized path would match nothing useful, so the method returns before
            ' taking the lock.
            If String.IsNullOrEmpty(normalizedPath) Then
                Return
            End If

            SyncLock _memoryLock
                ' Keys are collected first because the dictionary cannot be changed while it is
                ' being enumerated.
                Dim keysToRemove As New List(Of String)()
                For Each pair As KeyValuePair(Of String, LinkedListNode(Of MemoryCachePayload)) In _memoryMap
                    ' Compared ignoring case, so entries for every size, write time or resolution
                    ' variant of the path are removed; disk files are left untouched.
                    If String.Equals(pair.Value.Value.NormalizedFilePath, normalizedPath, StringComparison.OrdinalIgnoreCase) Then
                        keysToRemove.Add(pair.Key)
                    End If
                Next

                For Each key As String In keysToRemove
                    Dim node As LinkedListNode(Of MemoryCachePayload) = Nothing
                    If _memoryMap.TryGetValue(key, node) Then
                        ' Node and map entry are removed together to keep the two structures
                        ' matched.
                        _memoryLru.Remove(node)
                        _memoryMap.Remove(key)
                    End If
                Next
            End SyncLock
        End Sub

        ''' <summary>
        ''' サムネイル画像とメタデータのディスクキャッシュを全削除します。
        ''' </summary>
        ''' <returns>削除したファイル（画像＋メタデータ）の数を返すタスク。</returns>
        Public Function ClearDiskCacheAsync() As Task(Of Integer) Implements IThumbnailService.ClearDiskCacheAsync
            Return Task.Run(Of Integer)(
                Function()
                    ' メモリキャッシュもクリア
                    SyncLock _memoryLock
                        ' Memory is cleared first so no caller keeps getting entries whose disk
                        ' files are about to disappear.
                        _memoryMap.Clear()
                        _memoryLru.Clear()
                    End SyncLock

                    Dim deletedCount As Integer = 0

                    If Not IO.Directory.Exists(_diskCacheDir) Then
                        Return 0
                    End If

                    ' Every file under the folder is deleted, including sidecars and leftover
                    ' temporary files, and subfolders are walked recursively.
                    For Each filePath As String In Directory.EnumerateFiles(_diskCacheDir, "*", SearchOption.AllDirectories)
                        Try
                            File.Delete(filePath)
                            ' Only successful deletions are counted, so the result can be lower
                            ' than the number of files seen.
                            deletedCount += 1
                        Catch
                            ' 使用中などで削除できないファイルはスキップする。
                        End Try
                    Next

                    ' Empty subfolders remain; SaveToDiskCacheSafe recreates a missing subfolder
                    ' anyway.
                    Return deletedCount
                End Function
            )
        End Function

        ''' <summary>
        ''' サムネイルディスクキャッシュの総容量をバイト単位で返します。
        ''' </summary>
        Public Function GetDiskCacheSizeBytes() As Long Implements IThumbnailService.GetDiskCacheSizeBytes
            If Not IO.Directory.Exists(_diskCacheDir) Then
                Return 0L
            End If

            ' Counts every file, including sidecars and temporary files, so it can exceed what
            ' EnforceDiskCacheLimitSafe measures, which counts PNG files only.
            Dim totalBytes As Long = 0
            Try
                For Each filePath As String In Directory.EnumerateFiles(_diskCacheDir, "*", SearchOption.AllDirectories)
                    Try
                        ' A file removed between enumeration and the length read is skipped rather
                        ' than failing the total.
                        totalBytes += New FileInfo(filePath).Length
                    Catch
                    End Try
                Next
            Catch
            End Try

            ' If enumeration itself fails part way, the sum gathered so far is returned.
            Return totalBytes
        End Function

        ''' <summary>
        ''' ディスク上の完成済みキャッシュを読み込めた場合だけ、PNG バイト列と寸法情報を返します。
        ''' </summary>
        Private Function TryLoadFromDiskCache(cacheKey As String, filePath As String) As MemoryCachePayload
            Try
                ' The key's first two characters pick the subfolder, as in SaveToDiskCacheSafe.
                Dim diskPngPath = GetDiskCachePngPath(cacheKey)
                If Not IO.File.Exists(diskPngPath) Then
                    Return Nothing
                End If

                Dim pngBytes = File.ReadAllBytes(diskPngPath)
                Dim metaPath = GetDiskCacheMetaPath(cacheKey)
                ' A file cut off by an interrupted write fails the check; both it and its sidecar
                ' are deleted so the next request regenerates them.
                If Not IsCompletePngData(pngBytes) Then
                    TryDeleteFile(diskPngPath)
                    TryDeleteFile(metaPath)
                    Return Nothing
                End If

                Dim sourceWidth = 0
                Dim sourceHeight = 0
                ' A missing or malformed sidecar leaves width and height at 0 while the thumbnail
                ' itself is still used.
                If IO.File.Exists(metaPath) Then
                    ' The sidecar holds width and height as invariant-culture integers, for
                    ' example "1920,1080", giving width 1920 and height 1080.
                    Dim metaTokens As String() = File.ReadAllText(metaPath, Encoding.UTF8).Trim().Split(","c)
                    If metaTokens.Length >= 2 Then
                        [Integer].TryParse(metaTokens(0), NumberStyles.Integer, CultureInfo.InvariantCulture, sourceWidth)
                        [Integer].TryParse(metaTokens(1), NumberStyles.Integer, CultureInfo.InvariantCulture, sourceHeight)
                    End If
                End If

                Try
                    ' Refreshing the access time keeps recently read entries out of the
                    ' oldest-first deletion in EnforceDiskCacheLimitSafe.
                    IO.File.SetLastAccessTimeUtc(diskPngPath, DateTime.UtcNow)
                Catch
                End Try

                Return New MemoryCachePayload() With {
                    .Key = cacheKey,
                    .NormalizedFilePath = LibraryStorageService.NormalizePathKey(filePath),
                    .PngBytes = pngBytes,
                    .SourceWidth = sourceWidth,
                    .SourceHeight = sourceHeight
                }
            Catch
                ' Any read error is treated as a miss, which sends the caller on to decoding.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' ディスクキャッシュを保存しますが、失敗してもアプリ全体は続行します。
        ''' </summary>
        Private Sub SaveToDiskCacheSafe(payload As MemoryCachePayload)
            Try
                Dim diskPngPath = GetDiskCachePngPath(payload.Key)
                Dim diskMetaPath = GetDiskCacheMetaPath(payload.Key)
                ' Subfolders are created on demand, one per two-character key prefix.
                Dim pngDir As String = Path.GetDirectoryName(diskPngPath)
                If Not String.IsNullOrEmpty(pngDir) AndAlso Not IO.Directory.Exists(pngDir) Then
                    IO.Directory.CreateDirectory(pngDir)
                End If

                ' A unique temporary name keeps concurrent writers for the same key from writing
                ' into the same file before the swap into place.
                Dim tempPngFilePath = diskPngPath & ".tmp_" & Guid.NewGuid().ToString("N")
                IO.File.WriteAllBytes(tempPngFilePath, payload.PngBytes)
                ' The PNG is placed before the sidecar, so a reader in between may find the image
                ' without sizes and report 0 by 0.
                MoveOrReplaceFile(tempPngFilePath, diskPngPath)

                Dim metaContent = String.Format(CultureInfo.InvariantCulture, "{0},{1}", payload.SourceWidth, payload.SourceHeight)
                Dim tempMetaFilePath = diskMetaPath & ".tmp_" & Guid.NewGuid().ToString("N")
                ' Written without a byte order mark; the reader trims, splits on commas and
                ' parses.
                IO.File.WriteAllText(tempMetaFilePath, metaContent, New UTF8Encoding(False))
                MoveOrReplaceFile(tempMetaFilePath, diskMetaPath)

                ' 書込み100回ごとにバックグラウンドで容量制限を適用する
                If Interlocked.Increment(_diskWriteCounter) Mod 100 = 0 Then
                    ' Pruning runs on the thread pool and is not awaited, so writes never wait for
                    ' it.
                    Task.Run(AddressOf EnforceDiskCacheLimitSafe)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' ディスクキャッシュ容量を最大値以下に制限するため、最も古いファイルから削除します。
        ''' </summary>
        Private Sub EnforceDiskCacheLimitSafe()
            ' All errors are swallowed because this runs unobserved on a background task.
            Try
                If Not IO.Directory.Exists(_diskCacheDir) Then Return

                Dim allPngFiles As New List(Of FileInfo)()
                Dim totalBytes As Long = 0

                ' Only PNG files are counted and sorted; their sidecars are deleted alongside them
                ' but their size is not counted.
                For Each pngPath In Directory.EnumerateFiles(_diskCacheDir, "*.png", SearchOption.AllDirectories)
                    Try
                        Dim fileInfo = New FileInfo(pngPath)
                        allPngFiles.Add(fileInfo)
                        totalBytes += fileInfo.Length
                    Catch
                    End Try
                Next

                ' Pruning starts only above the cap of 524,288,000 bytes.
                If totalBytes <= MaxDiskCacheBytes Then Return

                ' 目標容量（上限の80%）まで減らす
                Dim targetBytes As Long = CLng(MaxDiskCacheBytes * 0.8)

                ' アクセス時刻の昇順（古い順）にソートして削除
                allPngFiles.Sort(Function(a, b) a.LastAccessTimeUtc.CompareTo(b.LastAccessTimeUtc))

                ' Walks from the least recently accessed file and stops as soon as the running
                ' total falls to the target.
                For Each fileInfo In allPngFiles
                    If totalBytes <= targetBytes Then Exit For
                    Try
                        Dim fileSize = fileInfo.Length
                        ' The size is read before deletion because FileInfo.Length cannot be read
                        ' for a file that no longer exists.
                        fileInfo.Delete()

                        ' 対応するメタデータファイルも削除
                        Dim metaPath = Path.ChangeExtension(fileInfo.FullName, ".meta")
                        ' The sidecar path is derived the same way GetDiskCacheMetaPath builds it,
                        ' by swapping the extension.
                        If IO.File.Exists(metaPath) Then
                            IO.File.Delete(metaPath)
                        End If

                        ' The total only drops for files that were really deleted, so a locked
                        ' file does not end the loop early.
                        totalBytes -= fileSize
                    Catch
                    End Try
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' LRU キャッシュから PNG ペイロードを取得し、アクセス順を更新します。
        ''' </summary>
        Private Function TryGetFromMemoryLru(cacheKey As String) As MemoryCachePayload
            ' Lookup and reordering happen under one lock so no other thread sees the node
            ' detached.
            SyncLock _memoryLock
                Dim node As LinkedListNode(Of MemoryCachePayload) = Nothing
                If _memoryMap.TryGetValue(cacheKey, node) Then
                    ' Moving the hit node to the head makes it the last candidate for eviction.
                    _memoryLru.Remove(node)
                    _memoryLru.AddFirst(node)
                    Return node.Value
                End If

                Return Nothing
            End SyncLock
        End Function

        ''' <summary>
        ''' PNG ペイロードを LRU に格納し、必要なら最古のエントリを退避します。
        ''' </summary>
        Private Sub PutIntoMemoryLru(payload As MemoryCachePayload)
            SyncLock _memoryLock
                Dim existing As LinkedListNode(Of MemoryCachePayload) = Nothing
                ' Re-adding an existing key replaces its payload in the same node and moves it to
                ' the head rather than creating a duplicate.
                If _memoryMap.TryGetValue(payload.Key, existing) Then
                    _memoryLru.Remove(existing)
                    existing.Value = payload
                    _memoryLru.AddFirst(existing)
                    Return
                End If

                Dim newNode = New LinkedListNode(Of MemoryCachePayload)(payload)
                _memoryLru.AddFirst(newNode)
                _memoryMap(payload.Key) = newNode

                ' Evicts from the tail until the count is back to 800; since one entry is added at
                ' a time, this removes at most one entry in normal use.
                While _memoryMap.Count > MaxMemoryCacheEntries AndAlso _memoryLru.Last IsNot Nothing
                    Dim lastNode = _memoryLru.Last
                    _memoryLru.RemoveLast()
                    _memoryMap.Remove(lastNode.Value.Key)
                End While
            End SyncLock
        End Sub

        ''' <summary>
        ''' キャッシュキーに対応するディスク上の PNG パスを返します。
        ''' </summary>
        Private Function GetDiskCachePngPath(cacheKey As String) As String
            ' Keys are hexadecimal, so two-character prefixes spread files over at most 256
            ' subfolders; a key shorter than two characters would throw.
            Dim prefix = cacheKey.Substring(0, 2)
            Return IO.Path.Combine(_diskCacheDir, prefix, cacheKey & ".png")
        End Function

        ''' <summary>
        ''' キャッシュキーに対応するディスク上のメタデータパスを返します。
        ''' </summary>
        Private Function GetDiskCacheMetaPath(cacheKey As String) As String
            Dim prefix = cacheKey.Substring(0, 2)
            Return IO.Path.Combine(_diskCacheDir, prefix, cacheKey & ".meta")
        End Function

        ''' <summary>
        ''' 一時ファイルを安全に最終パスへ反映します。既存ファイルは置き換え、失敗時はコピーにフォールバックします。
        ''' </summary>
        Private Shared Sub MoveOrReplaceFile(tempPath As String, destPath As String)
            Try
                If IO.File.Exists(destPath) Then
                    ' File.Replace swaps the file in without keeping a backup and ignores metadata
                    ' merge errors.
                    IO.File.Replace(tempPath, destPath, Nothing, True)
                Else
                    IO.File.Move(tempPath, destPath)
                End If
            Catch
                ' If the move or replace fails, copying with overwrite is tried instead, and the
                ' temporary file is then deleted.
                Try
                    IO.File.Copy(tempPath, destPath, True)
                Catch
                End Try

                Try
                    If IO.File.Exists(tempPath) Then
                        IO.File.Delete(tempPath)
                    End If
                Catch
                End Try
            End Try
        End Sub

        ''' <summary>
        ''' PNG シグネチャと IEND チャンクを確認し、壊れた PNG を再利用しないようにします。
        ''' </summary>
        Private Shared Function IsCompletePngData(data As Byte()) As Boolean
            ' A valid buffer needs at least 16 bytes, the length of both markers together.
            If data Is Nothing OrElse data.Length < PngSignature.Length + PngIendTrailer.Length Then
                Return False
            End If

            For i = 0 To PngSignature.Length - 1
                If data(i) <> PngSignature(i) Then
                    Return False
                End If
            Next

            ' The trailer is compared against the final bytes of the buffer, so trailing data
            ' after it also fails the check.
            Dim trailerOffset = data.Length - PngIendTrailer.Length
            For i = 0 To PngIendTrailer.Length - 1
                If data(trailerOffset + i) <> PngIendTrailer(i) Then
                    Return False
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' 不正なキャッシュファイルを削除しますが、失敗してもアプリ全体は続行します。
        ''' </summary>
        Private Shared Sub TryDeleteFile(filePath As String)
            Try
                If IO.File.Exists(filePath) Then
                    IO.File.Delete(filePath)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' PNG バイト列からビットマップを生成します。
        ''' </summary>
        Private Shared Function CreateBitmapFromPngBytes(pngBytes As Byte()) As Bitmap
            ' Nothing or an empty array returns Nothing without raising an exception.
            If pngBytes Is Nothing OrElse pngBytes.Length = 0 Then
                Return Nothing
            End If

            Try
                Using memoryStream = New MemoryStream(pngBytes, False)
                    ' Validation is on, so bytes that are not a readable image throw here and end
                    ' in the Catch below.
                    Using image = Drawing.Image.FromStream(memoryStream, True, True)
                        ' The returned bitmap is produced before both Using blocks dispose the
                        ' stream and the decoded image.
                        Return SvgImageDecoder.EnsureArgb32Copy(image)
                    End Using
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' キャッシュキーを生成します。
        ''' </summary>
        Public Shared Function ComputeCacheKey(filePath As String, fileSizeBytes As Long, lastWriteTimeUtc As Date, resolution As Integer) As String
            ' Lowercasing the normalized path makes paths that differ only in case share one key.
            Dim normalizedPath = LibraryStorageService.NormalizePathKey(filePath).ToLowerInvariant()
            ' For example, path c:\a.png, size 1000, ticks 5 and resolution 256 hash the string
            ' "c:\a.png|1000|5|256".
            Dim payload = String.Format(CultureInfo.InvariantCulture, "{0}|{1}|{2}|{3}", normalizedPath, fileSizeBytes, lastWriteTimeUtc.Ticks, resolution)

            Using sha As SHA256 = SHA256.Create()
                Dim hashBytes = sha.ComputeHash(Encoding.UTF8.GetBytes(payload))
                Dim builder = New StringBuilder(32)

                ' Only the first 16 of the 32 hash bytes are kept, giving a 32-character lowercase
                ' hexadecimal key.
                For i = 0 To 15
                    builder.Append(hashBytes(i).ToString("x2", CultureInfo.InvariantCulture))
                Next

                Return builder.ToString()
            End Using
        End Function

        ''' <summary>
        ''' プレースホルダーのサムネイル画像を生成します。
        ''' </summary>
        Public Shared Function CreatePlaceholderThumbnail(labelText As String, isError As Boolean) As Bitmap
            ' The caller owns and must dispose the returned bitmap; it is never stored in a cache.
            Dim bitmap = New Bitmap(160, 160, PixelFormat.Format32bppArgb)

            Using graphics = Drawing.Graphics.FromImage(bitmap)
                graphics.SmoothingMode = SmoothingMode.AntiAlias
                graphics.Clear(If(isError, Color.FromArgb(254, 242, 242), Color.FromArgb(248, 250, 252)))

                Using borderPen = New Pen(If(isError, Color.FromArgb(229, 180, 180), Color.FromArgb(226, 232, 240)), 1.5F)
                    ' A 157-pixel square drawn from offset 1 keeps the 1.5-pixel border inside the
                    ' 160-pixel canvas.
                    graphics.DrawRectangle(borderPen, 1, 1, 157, 157)
                End Using

                Using textFont = New Font("Yu Gothic UI", 10.0F, FontStyle.Bold)
                    Using textBrush As New SolidBrush(If(isError, Color.FromArgb(185, 28, 28), Color.FromArgb(100, 116, 139)))
                        Using format = New StringFormat() With {
                            .Alignment = StringAlignment.Center,
                            .LineAlignment = StringAlignment.Center
                        }
                            ' Blank or missing labels fall back to a default loading text,
                            ' centered in a rectangle inset 8 pixels on each side.
                            graphics.DrawString(If(String.IsNullOrWhiteSpace(labelText), "読込中", labelText), textFont, textBrush, New RectangleF(8, 8, 144, 144), format)
                        End Using
                    End Using
                End Using
            End Using

            Return bitmap
        End Function

        ''' <summary>
        ''' メモリキャッシュと同時実行制御を解放します。
        ''' </summary>
        Public Sub Dispose() Implements IThumbnailService.Dispose
            ' A second call returns at once, so disposing the semaphore twice is avoided.
            If _disposed Then
                Return
            End If

            _disposed = True
            ' After this, any Wait or Release on the gate throws, which is why GetThumbnailAsync
            ' checks _disposed first.
            _decodeGate.Dispose()

            SyncLock _memoryLock
                ' The disk cache is kept; only memory is cleared.
                _memoryMap.Clear()
                _memoryLru.Clear()
            End SyncLock
        End Sub

        ''' <summary>
        ''' One cached thumbnail: PNG bytes with the source image's original size, shared by the
        ''' memory and disk tiers.
        ''' </summary>
        Private Class MemoryCachePayload
            ''' <summary>
            ''' Must equal the dictionary key, because eviction uses it to remove the map entry for
            ''' the tail node.
            ''' </summary>
            Public Property Key As String
            ''' <summary>
            ''' Used only by InvalidateFile to find every entry for one file.
            ''' </summary>
            Public Property NormalizedFilePath As String
            Public Property PngBytes As Byte()
            ''' <summary>
            ''' Size of the original image, not the thumbnail; 0 when a disk entry's sidecar was
            ''' missing or malformed.
            ''' </summary>
            Public Property SourceWidth As Integer
            Public Property SourceHeight As Integer
        End Class
    End Class

End Namespace
