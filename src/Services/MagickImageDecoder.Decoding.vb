Imports System.IO
Imports System.Threading
Imports ImageMagick

Namespace Services
    Partial Public Class MagickImageDecoder

        ''' <summary>
        ''' Magick.NET で読み込み、表示向きに直して長辺を maxSidePixels 以下へ縮小した Bitmap を返す。
        ''' 失敗は例外ではなく失敗結果で返す。取り消しだけは例外のまま呼出元へ伝える。
        ''' </summary>
        Private Function DecodeInternal(filePath As String, maxSidePixels As Integer, isThumbnail As Boolean, cancellationToken As CancellationToken) As DecodedBitmapResult
            ' Checked before reading, so a request already cancelled does no file I/O.
            cancellationToken.ThrowIfCancellationRequested()
            Dim bytes As Byte()
            Try
                bytes = File.ReadAllBytes(filePath)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Return DecodedBitmapResult.CreateFailure(FileAccessFailureLead & ex.Message)
            End Try
            ' An empty file fails before Magick.NET is involved, with the message shared with
            ' SvgImageDecoder.
            If bytes.Length = 0 Then
                Return DecodedBitmapResult.CreateFailure(SvgImageDecoder.EmptyFileMessage)
            End If

            Try
                MagickNativeLoader.Configure()
                Using magick As New MagickImage(bytes)
                    cancellationToken.ThrowIfCancellationRequested()
                    ' Orientation is applied before Width and Height are read, so a 4000 by 3000
                    ' photo tagged as rotated a quarter turn reports 3000 by 4000.
                    magick.AutoOrient()
                    Dim srcW As Integer = CInt(magick.Width)
                    Dim srcH As Integer = CInt(magick.Height)
                    Dim fit As Size = SvgImageDecoder.ComputeFitSize(srcW, srcH, maxSidePixels, False)
                    If fit.Width <> srcW OrElse fit.Height <> srcH Then
                        ' IgnoreAspectRatio makes Magick.NET use the computed fit size exactly
                        ' instead of recomputing it; no resize is done when the fit equals the
                        ' source size.
                        Dim geometry As New MagickGeometry(CUInt(fit.Width), CUInt(fit.Height)) With {.IgnoreAspectRatio = True}
                        If isThumbnail Then
                            ' Magick.NET Thumbnail also strips the image's profiles.
                            magick.Thumbnail(geometry)
                        Else
                            magick.Resize(geometry)
                        End If
                    End If
                    cancellationToken.ThrowIfCancellationRequested()

                    Using ms As New MemoryStream(magick.ToByteArray(MagickFormat.Png32))
                        ' GDI+ needs the stream open as long as an image made by FromStream lives,
                        ' and both are disposed on return, so only what EnsureArgb32Copy builds
                        ' from decoded is returned.
                        Using decoded As Image = Image.FromStream(ms, True, True)
                            Return New DecodedBitmapResult With {
                                .ImageData = SvgImageDecoder.EnsureArgb32Copy(decoded),
                                .SourceWidth = srcW,
                                .SourceHeight = srcH,
                                .Success = True
                            }
                        End Using
                    End Using
                End Using
            Catch ex As OperationCanceledException
                ' Placed before the general catch so cancellation reaches the caller instead of
                ' becoming a failure result.
                Throw
            Catch ex As Exception
                Return DecodedBitmapResult.CreateFailure("画像を読み込めませんでした（形式の誤りや破損の可能性があります）。詳細: " & ex.Message)
            End Try
        End Function

    End Class
End Namespace
