' Decodes PNG, JPEG, GIF, BMP and ICO files with System.Drawing and hands work to an injected
' fallback decoder whenever GDI+ throws, and for ICO before GDI+ is tried at all.
' ReadImageDimensions reads only the header and swaps width and height for EXIF orientations 5 to
' 8. DecodeThumbnail and DecodePreview only raise the requested size to a floor and then share
' DecodeInternal. DecodeInternal loads the file into memory, turns the image upright by its EXIF
' orientation, and draws it into a new 32-bit ARGB bitmap that the caller receives in the result.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading

Namespace Services

    ''' <summary>
    ''' .NET 標準の System.Drawing (GDI+) で動作する高速デコーダー。
    '''
    ''' PNG / JPEG / GIF / BMP / ICO を対象とする。
    ''' </summary>
    Public Class GdiImageDecoder
        Implements IImageDecoder

        Private Shared ReadOnly _extensions As String() = {".png", ".jpg", ".jpeg", ".gif", ".bmp", ".ico"}
        ''' <summary>
        ''' May be Nothing; every use checks for that and then returns ImageDimensions.Empty or a
        ''' failure result instead.
        ''' </summary>
        Private ReadOnly _fallbackDecoder As IImageDecoder

        ''' <summary>
        ''' GDI+ で処理できない場合（未対応形式・破損ヘッダー等）や ICO の
        ''' フォールバックとして使うデコーダーを保持する。
        ''' </summary>
        Public Sub New(fallbackDecoder As IImageDecoder)
            _fallbackDecoder = fallbackDecoder
        End Sub

        Public ReadOnly Property SupportedExtensions As IReadOnlyCollection(Of String) Implements IImageDecoder.SupportedExtensions
            Get
                Return _extensions
            End Get
        End Property

        Public Function CanDecode(filePath As String) As Boolean Implements IImageDecoder.CanDecode
            If String.IsNullOrWhiteSpace(filePath) Then Return False
            Dim ext As String = Path.GetExtension(filePath)
            Return _extensions.Any(Function(e) String.Equals(e, ext, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function ReadImageDimensions(filePath As String) As ImageDimensions Implements IImageDecoder.ReadImageDimensions
            Try
                Dim ext As String = Path.GetExtension(filePath).ToLowerInvariant()

                ' ICO の寸法はフォールバックデコーダーで取得する
                If ext = ".ico" Then
                    ' ICO files skip GDI+ entirely here; without a fallback their dimensions are
                    ' reported as Empty.
                    Return If(_fallbackDecoder IsNot Nothing, _fallbackDecoder.ReadImageDimensions(filePath), ImageDimensions.Empty)
                End If

                ' 主処理は System.Drawing.Image.FromStream。
                ' GDI+ は PNG のヘッダーを解析するだけで寸法が取得できる。IHDR チャンク直読みの必要はない。
                Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                    ' The third argument False turns off image data validation, so GDI+ can report
                    ' the size without checking the pixel data; the second turns off embedded
                    ' color management.
                    Using img As Image = Image.FromStream(fs, False, False)
                        Dim w As Integer = img.Width
                        Dim h As Integer = img.Height

                        ' EXIF Orientation を反映
                        Dim exifOrientation As Integer = TryReadExifOrientation(img)
                        ' Orientations 5 to 8 include a 90 or 270 degree turn, so a 4000x3000
                        ' photo with orientation 6 is reported as 3000x4000, matching the size
                        ' DecodeInternal produces after rotating.
                        If exifOrientation >= 5 AndAlso exifOrientation <= 8 Then
                            Dim tmp As Integer = w : w = h : h = tmp
                        End If

                        Return New ImageDimensions() With {
                            .Width = w,
                            .Height = h,
                            .FormatName = AssetScannerService.GetFormatLabel(ext)
                        }
                    End Using
                End Using
            Catch
                ' Any exception on the GDI+ path, such as a missing or unreadable file, becomes a
                ' fallback call, or Empty when no fallback exists.
                Return If(_fallbackDecoder IsNot Nothing, _fallbackDecoder.ReadImageDimensions(filePath), ImageDimensions.Empty)
            End Try
        End Function

        Public Function DecodeThumbnail(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult Implements IImageDecoder.DecodeThumbnail
            ' The requested size is raised to a floor of 32 pixels, so a request of 16 decodes at
            ' 32; DecodePreview uses a floor of 128 in the same way.
            Return DecodeInternal(filePath, Math.Max(32, maxSidePixels), cancellationToken)
        End Function

        Public Function DecodePreview(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult Implements IImageDecoder.DecodePreview
            Return DecodeInternal(filePath, Math.Max(128, maxSidePixels), cancellationToken)
        End Function

        ''' <summary>
        ''' GDI+ を用いた縮小デコード。
        ''' ICO はフォールバックデコーダーを優先し、GDI+ で処理できない場合もフォールバックする。
        ''' </summary>
        Private Function DecodeInternal(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult
            ' Checked first so that a cancelled request does no file I/O and never reaches the ICO
            ' fallback.
            cancellationToken.ThrowIfCancellationRequested()

            ' ICO フォーマット (.ico) は特殊なためフォールバックを試す
            If Path.GetExtension(filePath).ToLowerInvariant() = ".ico" AndAlso _fallbackDecoder IsNot Nothing Then
                Dim fallbackResult As DecodedBitmapResult = _fallbackDecoder.DecodeThumbnail(filePath, maxSidePixels, cancellationToken)
                ' A failed ICO fallback is not final, because the file is still tried with GDI+
                ' below.
                If fallbackResult.Success Then Return fallbackResult
            End If

            Try
                ' UNC パス環境やネットワークドライブで遅延が大きい場合、
                ' File.ReadAllBytes + MemoryStream でプリロードしておくと Image.FromStream の再シークコストが消える
                Dim fileBytes As Byte() = File.ReadAllBytes(filePath)
                If fileBytes.Length = 0 Then
                    Return DecodedBitmapResult.CreateFailure("ファイルが空（0バイト）のため読み込めません。")
                End If

                cancellationToken.ThrowIfCancellationRequested()

                ' GDI+ needs its source stream open for the life of the Image, so fullImage is
                ' disposed inside this Using, while scaledBmp is a separate bitmap that stays
                ' valid after both are closed.
                Using ms As New MemoryStream(fileBytes, False)
                    Using fullImage As Image = Image.FromStream(ms, True, True)
                        ' EXIF Orientation をサムネイル生成時に反映
                        ApplyExifOrientation(fullImage)

                        ' Width and height are read after ApplyExifOrientation because RotateFlip
                        ' changes the image in place; a 4000x3000 image with orientation 6 gives
                        ' srcW 3000 and srcH 4000.
                        Dim srcW As Integer = fullImage.Width
                        Dim srcH As Integer = fullImage.Height

                        ' 縮小後のサイズ計算
                        Dim targetSize As Size = SvgImageDecoder.ComputeFitSize(srcW, srcH, maxSidePixels, False)
                        Dim targetW As Integer = targetSize.Width
                        Dim targetH As Integer = targetSize.Height

                        ' Graphics.DrawImage での縮小描画
                        ' Image.GetThumbnailImage は組み込み画像（IMGファイル内の埋め込みサムネイル）が存在せず
                        ' その場合に GDI+ 内部でフルサイズデコード後縮小するため効果がない。
                        ' ここで明示的に制御済みの Graphics API を用いる。
                        Dim scaledBmp As New Bitmap(targetW, targetH, PixelFormat.Format32bppArgb)
                        ' A failed draw disposes the new bitmap before the error goes on to the fallback decoder.
                        Try
                            Using g As Graphics = Graphics.FromImage(scaledBmp)
                                g.Clear(Color.Transparent)
                                g.CompositingQuality = CompositingQuality.HighQuality
                                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                                g.SmoothingMode = SmoothingMode.HighQuality
                                g.PixelOffsetMode = PixelOffsetMode.HighQuality

                                ' 縁のタイリング回避
                                Using attr As New ImageAttributes()
                                    ' TileFlipXY mirrors the source beyond its edges, so bicubic
                                    ' sampling at the border blends with edge pixels instead of a
                                    ' wrapped opposite edge.
                                    attr.SetWrapMode(WrapMode.TileFlipXY)
                                    g.DrawImage(fullImage, New Rectangle(0, 0, targetW, targetH), 0, 0, srcW, srcH, GraphicsUnit.Pixel, attr)
                                End Using
                            End Using
                        Catch
                            scaledBmp.Dispose()
                            Throw
                        End Try

                        ' SourceWidth and SourceHeight carry the upright full-size dimensions, not
                        ' the scaled ones, and scaledBmp is not disposed here, so it passes to the
                        ' result.
                        Return New DecodedBitmapResult() With {
                            .ImageData = scaledBmp,
                            .SourceWidth = srcW,
                            .SourceHeight = srcH,
                            .Success = True
                        }
                    End Using
                End Using
            Catch Ex As OperationCanceledException
                ' Cancellation is rethrown so that it is neither turned into a failure result nor
                ' retried by the fallback.
                Throw
            Catch
                ' GDI+ が処理できない場合はフォールバック
                If _fallbackDecoder IsNot Nothing Then
                    ' Any other exception, such as GDI+ rejecting a corrupt header, retries the
                    ' same file with the fallback decoder at the same clamped size.
                    Return _fallbackDecoder.DecodePreview(filePath, maxSidePixels, cancellationToken)
                End If
                Return DecodedBitmapResult.CreateFailure("画像の読み込みに失敗しました。")
            End Try
        End Function

        ''' <summary>
        ''' EXIF Orientation タグ (274) を読み取る。見つからない場合は 1 (回転なし) を返す。
        ''' </summary>
        Private Shared Function TryReadExifOrientation(img As Image) As Integer
            Try
                ' Tag 274 is the EXIF Orientation; without the tag, or on any exception while
                ' reading it, the result is 1, meaning no rotation.
                If img.PropertyIdList Is Nothing OrElse Not img.PropertyIdList.Contains(274) Then Return 1
                Dim prop As Imaging.PropertyItem = img.GetPropertyItem(274)
                If prop IsNot Nothing AndAlso prop.Value IsNot Nothing AndAlso prop.Value.Length >= 2 Then
                    ' Only the first two bytes are read, as an unsigned 16-bit value;
                    ' ApplyExifOrientation treats any value outside 2 to 8 as no rotation.
                    Return BitConverter.ToUInt16(prop.Value, 0)
                End If
            Catch
            End Try
            Return 1
        End Function

        ''' <summary>
        ''' EXIF Orientation 情報を元に System.Drawing.Image を操作して回転を修正する
        ''' </summary>
        Private Shared Sub ApplyExifOrientation(img As Image)
            ' Maps orientations 2 to 8 to the RotateFlip that makes the image upright; 5 and 7
            ' combine a quarter turn with a horizontal flip.
            Select Case TryReadExifOrientation(img)
                Case 2 : img.RotateFlip(RotateFlipType.RotateNoneFlipX)
                Case 3 : img.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case 4 : img.RotateFlip(RotateFlipType.Rotate180FlipX)
                Case 5 : img.RotateFlip(RotateFlipType.Rotate90FlipX)
                Case 6 : img.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case 7 : img.RotateFlip(RotateFlipType.Rotate270FlipX)
                Case 8 : img.RotateFlip(RotateFlipType.Rotate270FlipNone)
                Case Else
                    ' 1 or unknown → 回転なし
            End Select
        End Sub

    End Class

End Namespace
