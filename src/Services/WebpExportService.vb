' Converts a list of image files to WebP with ImageMagick on a background task, reporting progress
' per file and returning totals in a WebpExportSummary. ExportToWebpAsync chooses each output
' folder and picks a destination name through ResolveTargetPath and EnsureUniqueWebpPath. It then
' hands the file to ConvertSingleToWebp, which rasterizes SVG through the injected decoder or
' loads other formats directly, optionally shrinks the image, and writes to a temporary file
' before moving it into place. A per-run set of reserved destination paths stops two sources from
' landing on the same name. Per-file errors are counted and the loop continues, while cancellation
' ends the loop early.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports ImageMagick
Imports WebAssetVault.Models
Namespace Services
''' <summary>
''' 選択した素材を同階層または指定フォルダへ WebP 書き出しする（ImageMagick）。
''' </summary>
Public Class WebpExportService
    ''' <summary>
    ''' The decoder is used only to rasterize SVG sources.
    ''' </summary>
    Private ReadOnly _decoder As IImageDecoder

    Public Sub New(Optional decoder As IImageDecoder = Nothing)
        ' When no decoder is passed, a CompositeImageDecoder is created.
        _decoder = If(decoder, New CompositeImageDecoder())
    End Sub

    ''' <summary>
    ''' 非同期で WebP 書き出しを実行する。
    ''' </summary>
    Public Function ExportToWebpAsync(sourcePaths As IReadOnlyList(Of String),
                                      options As WebpExportOptions,
                                      progress As IProgress(Of OperationProgressInfo),
                                      cancellationToken As CancellationToken) As Task(Of WebpExportSummary)
        If sourcePaths Is Nothing Then
            Throw New ArgumentNullException(NameOf(sourcePaths))
        End If
        ' The background work reads only the result of options.Clone(), or default options when
        ' Nothing is passed.
        Dim opts = If(options IsNot Nothing, options.Clone(), New WebpExportOptions())
        ' Because the token is also passed to Task.Run, a token that is already canceled before
        ' the task starts yields a canceled task without running the body.
        Return Task.Run(Function()
                            ' This runs on the worker thread before any MagickImage is created.
                            MagickNativeLoader.Configure()
                            Dim summary As New WebpExportSummary() With {.TotalCount = sourcePaths.Count}
                            ' An empty list returns a summary with TotalCount 0 and sends no
                            ' progress reports.
                            If sourcePaths.Count = 0 Then
                                Return summary
                            End If

                            ' A fixed output folder is checked and created once up front, and a
                            ' blank folder throws, which faults the returned task.
                            If Not opts.UseSourceDirectory Then
                                If String.IsNullOrWhiteSpace(opts.OutputDirectory) Then
                                    Throw New InvalidOperationException("書き出し先フォルダが指定されていません。")
                                End If

                                Directory.CreateDirectory(opts.OutputDirectory)
                            End If

                            ' Quality is clamped to 1–100, so 0 becomes 1, 150 becomes 100, and 80
                            ' stays 80.
                            Dim quality = CUInt(Math.Max(1, Math.Min(100, opts.Quality)))
                            Dim processed = 0
                            ' Holds the normalized destinations written in this run. Without it,
                            ' under Overwrite, a.png and a.jpg would both map to a.webp and the
                            ' second file would replace the first. With it, the second file goes
                            ' to a-1.webp.
                            Dim reservedPaths As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

                            For Each sourcePath In sourcePaths
                                ' Cancellation is checked before each file. Files not yet reached
                                ' are counted in no bucket and get no progress report.
                                If cancellationToken.IsCancellationRequested Then
                                    summary.WasCanceled = True
                                    Exit For
                                End If

                                ' The name is taken before the Try block so that error messages
                                ' and progress in Finally can use it.
                                Dim fileName = Path.GetFileName(sourcePath)

                                Try
                                    ' A missing source counts as a failure. Continue For still
                                    ' passes through Finally, so progress is reported for it.
                                    If String.IsNullOrWhiteSpace(sourcePath) OrElse Not File.Exists(sourcePath) Then
                                        summary.FailedCount += 1
                                        summary.ErrorMessages.Add(fileName & ": 元ファイルが見つかりません。")
                                        Continue For
                                    End If

                                    ' The source size is read before conversion but added to the
                                    ' totals only when the conversion succeeds.
                                    Dim sourceSize = New FileInfo(sourcePath).Length
                                    Dim targetDir = If(opts.UseSourceDirectory,
                                                       Path.GetDirectoryName(sourcePath),
                                                       opts.OutputDirectory)
                                    Directory.CreateDirectory(targetDir)

                                    Dim destPath = ResolveTargetPath(sourcePath, targetDir, opts.ConflictAction)
                                    ' An empty path comes only from the Skip conflict policy, so
                                    ' the file counts as skipped.
                                    If String.IsNullOrEmpty(destPath) Then
                                        summary.SkippedCount += 1
                                        Continue For
                                    End If

                                    If reservedPaths.Contains(LibraryStorageService.NormalizePathKey(destPath)) Then
                                        destPath = EnsureUniqueWebpPath(targetDir, Path.GetFileNameWithoutExtension(destPath))
                                    End If

                                    ConvertSingleToWebp(sourcePath, destPath, opts, quality, cancellationToken)
                                    ' A path is reserved only after a successful write, so a
                                    ' failed file does not block that name.
                                    reservedPaths.Add(LibraryStorageService.NormalizePathKey(destPath))

                                    Dim outSize = New FileInfo(destPath).Length
                                    summary.SucceededCount += 1
                                    summary.TotalSourceBytes += sourceSize
                                    summary.TotalOutputBytes += outSize
                                    summary.OutputPaths.Add(destPath)
                                Catch ex As OperationCanceledException
                                    summary.WasCanceled = True
                                    Exit For
                                Catch ex As Exception
                                    summary.FailedCount += 1
                                    summary.ErrorMessages.Add(String.Format(CultureInfo.InvariantCulture, "{0}: {1}", fileName, ex.Message))
                                Finally
                                    ' Every attempted file is counted here, whether it succeeded,
                                    ' was skipped, failed or was canceled, so CompletedCount
                                    ' reaches the total unless the run stopped early.
                                    processed += 1
                                    If progress IsNot Nothing Then
                                        progress.Report(New OperationProgressInfo() With {
                                            .CompletedCount = processed,
                                            .TotalCount = sourcePaths.Count,
                                            .CurrentItemName = fileName,
                                            .Message = String.Format(CultureInfo.InvariantCulture, "WebP書き出し中: {0} ({1}/{2})", fileName, processed, sourcePaths.Count)
                                        })
                                    End If
                                End Try
                            Next

                            ' When the run was canceled, SucceededCount plus FailedCount plus
                            ' SkippedCount can be less than TotalCount.
                            Return summary
                        End Function, cancellationToken)
    End Function

    Private Sub ConvertSingleToWebp(sourcePath As String,
                                    destPath As String,
                                    options As WebpExportOptions,
                                    quality As UInteger,
                                    cancellationToken As CancellationToken)
        cancellationToken.ThrowIfCancellationRequested()

        ' Lowercasing the extension makes ".SVG" go through the rasterizer too.
        Dim extension = Path.GetExtension(sourcePath).ToLowerInvariant()
        Dim magickImage As MagickImage = Nothing

        Try
            If extension = ".svg" Then
                ' The render size is clamped to 64–4096, so 10000 becomes 4096 and 0 becomes 64.
                Dim renderMax = Math.Max(64, Math.Min(4096, options.SvgRenderMaxSide))
                Dim decoded = _decoder.DecodePreview(sourcePath, renderMax, cancellationToken)

                ' A failed decode throws the decoder's own message, or a generic one when that is
                ' blank, and the caller records it as a failure.
                If Not decoded.Success OrElse decoded.ImageData Is Nothing Then
                    Throw New InvalidOperationException(If(String.IsNullOrWhiteSpace(decoded.ErrorMessage),
                                                          "SVGのラスタライズに失敗しました。",
                                                          decoded.ErrorMessage))
                End If

                Dim pngBytes As Byte()
                ' The decoded bitmap is disposed as soon as it is encoded to PNG in memory, and
                ' ImageMagick then reads those PNG bytes.
                Using bmp = decoded.ImageData
                    Using ms As New MemoryStream()
                        bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                        pngBytes = ms.ToArray()
                    End Using
                End Using

                magickImage = New MagickImage(pngBytes)
            Else
                Dim imageBytes = File.ReadAllBytes(sourcePath)
                ' An empty file is rejected here with a clear message instead of whatever error
                ' ImageMagick would raise.
                If imageBytes.Length = 0 Then
                    Throw New InvalidDataException("ファイルが空（0バイト）のため読み込めません。")
                End If

                magickImage = New MagickImage(imageBytes)
                ' AutoOrient applies the EXIF orientation to raster images only, since the SVG
                ' path does not use it.
                magickImage.AutoOrient()
            End If

            ' A second cancellation check sits between decoding and the resize and encode steps.
            cancellationToken.ThrowIfCancellationRequested()

            If options.EnableResize AndAlso (options.MaxWidth > 0 OrElse options.MaxHeight > 0) Then
                Dim w = CUInt(Math.Max(0, options.MaxWidth))
                Dim h = CUInt(Math.Max(0, options.MaxHeight))
                ' Greater makes the resize only shrink images that exceed the bounds while keeping
                ' the aspect ratio, so 4000x3000 with bounds of 2000x2000 becomes 2000x1500 and
                ' 1000x800 is left unchanged.
                Dim geometry As New MagickGeometry(w, h) With {.Greater = True}
                magickImage.Resize(geometry)
            End If

            magickImage.Format = MagickFormat.WebP
            magickImage.Quality = quality
            ' Sets libwebp's compression method, which trades encoding speed against output size
            ' on a 0–6 scale.
            magickImage.Settings.SetDefine(MagickFormat.WebP, "method", "4")

            If options.Lossless Then
                magickImage.Settings.SetDefine(MagickFormat.WebP, "lossless", "true")
            End If

            ' The temporary file sits beside the destination with a random suffix, so a partial
            ' write never appears under the final name and the later move stays on the same
            ' volume.
            Dim tempPath = destPath & ".tmp_" & Guid.NewGuid().ToString("N")

            Try
                magickImage.Write(tempPath, MagickFormat.WebP)
                cancellationToken.ThrowIfCancellationRequested()

                ' An existing destination, which occurs under Overwrite, is swapped in with
                ' File.Replace without keeping a backup. Otherwise File.Move is used, and it
                ' throws if a file appeared there in the meantime.
                If File.Exists(destPath) Then
                    File.Replace(tempPath, destPath, Nothing, True)
                Else
                    File.Move(tempPath, destPath)
                End If
            Catch
                ' A failure while deleting the temporary file is ignored so that the bare Throw
                ' re-raises the original error.
                Try
                    If File.Exists(tempPath) Then
                        File.Delete(tempPath)
                    End If
                Catch
                End Try

                Throw
            End Try
        Finally
            ' The native image is disposed on every path, including after failures and
            ' cancellation.
            If magickImage IsNot Nothing Then
                magickImage.Dispose()
            End If
        End Try
    End Sub

    Private Shared Function ResolveTargetPath(sourcePath As String,
                                              targetDirectory As String,
                                              conflictAction As WebpConflictAction) As String
        Dim baseName = Path.GetFileNameWithoutExtension(sourcePath)
        Dim targetPath = Path.Combine(targetDirectory, baseName & ".webp")
        ' This detects a source that is already the .webp the export would write, such as
        ' photo.webp exported into its own folder.
        Dim sourceIsTarget = String.Equals(LibraryStorageService.NormalizePathKey(sourcePath),
                                           LibraryStorageService.NormalizePathKey(targetPath),
                                           StringComparison.OrdinalIgnoreCase)

        ' A free name that is not the source itself is used unchanged, whatever the conflict
        ' policy.
        If Not File.Exists(targetPath) AndAlso Not sourceIsTarget Then
            Return targetPath
        End If

        Select Case conflictAction
            Case WebpConflictAction.Overwrite
                ' Overwrite never targets the source itself. In that case it writes
                ' photo_webp.webp, numbered if that name is also taken.
                If sourceIsTarget Then
                    Return EnsureUniqueWebpPath(targetDirectory, baseName & "_webp")
                End If

                Return targetPath

            Case WebpConflictAction.Skip
                Return String.Empty

            ' Any other policy renames the output, so an existing photo.webp leads to
            ' photo-1.webp, and a source that is its own target leads to photo_webp.webp.
            Case Else
                Dim candidateBase = If(sourceIsTarget, baseName & "_webp", baseName)
                Return EnsureUniqueWebpPath(targetDirectory, candidateBase)
        End Select
    End Function

    ''' <summary>
    ''' Tries base.webp, then base-1.webp, base-2.webp and so on, returning the first name that does
    ''' not exist on disk. Files written earlier in the run already exist, so they are skipped as
    ''' well.
    ''' </summary>
    Private Shared Function EnsureUniqueWebpPath(targetDirectory As String, baseName As String) As String
        Dim candidate = Path.Combine(targetDirectory, baseName & ".webp")
        If Not File.Exists(candidate) Then
            Return candidate
        End If

        Dim suffix = 1
        Do
            Dim namedCandidate = Path.Combine(targetDirectory, String.Format(CultureInfo.InvariantCulture, "{0}-{1}.webp", baseName, suffix))
            If Not File.Exists(namedCandidate) Then
                Return namedCandidate
            End If

            suffix += 1
        Loop
    End Function
End Class
End Namespace
