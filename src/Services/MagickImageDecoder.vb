' Reports image sizes and produces thumbnail and preview bitmaps for the raster formats in the
' extension list, using Magick.NET. ReadImageDimensions configures the native loader before it
' touches Magick.NET. Both decode methods only clamp their size argument and hand off to
' DecodeInternal, each passing a different Boolean flag.
Imports System.IO
Imports System.Threading
Imports ImageMagick

Namespace Services
    ''' <summary>
    ''' ImageMagick（Magick.NET）による実装。<see href="https://github.com/dlemstra/Magick.NET">Magick.NET</see> を参照します。
    ''' WebP / AVIF / PNG / JPEG / GIF / BMP / ICO など。
    ''' </summary>
    Partial Public Class MagickImageDecoder
        Implements IImageDecoder

        Friend Const FileAccessFailureLead As String =
            "ファイルを開けませんでした（他のアプリで使用中か、アクセスできない場所の可能性があります）。詳細: "

        ''' <summary>
        ''' Lowercase with a leading dot, the same form Path.GetExtension returns; CanDecode
        ''' compares against these ignoring case.
        ''' </summary>
        Private Shared ReadOnly _extensions As String() = {".webp", ".avif", ".png", ".jpg", ".jpeg", ".gif", ".bmp", ".ico"}

        Public ReadOnly Property SupportedExtensions As IReadOnlyCollection(Of String) Implements IImageDecoder.SupportedExtensions
            Get
                Return _extensions
            End Get
        End Property

        Public Function CanDecode(filePath As String) As Boolean Implements IImageDecoder.CanDecode
            If String.IsNullOrWhiteSpace(filePath) Then
                Return False
            End If
            Dim e As String = Path.GetExtension(filePath)
            ' For "photo.JPG" the extension ".JPG" matches ".jpg"; a path with no extension yields
            ' an empty string, which matches nothing.
            Return _extensions.Any(Function(x) String.Equals(x, e, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function ReadImageDimensions(filePath As String) As ImageDimensions Implements IImageDecoder.ReadImageDimensions
            Try
                ' Must run before MagickImageInfo so the native library is located first;
                ' Configure does real work only on its first call.
                MagickNativeLoader.Configure()
                Dim info As New MagickImageInfo(filePath)
                Dim w As Integer = CInt(info.Width)
                Dim h As Integer = CInt(info.Height)
                ' EXIF orientations LeftTop, RightTop, RightBottom and LeftBottom turn the picture
                ' by 90 degrees, so stored 4000×3000 pixels display as 3000×4000 and width and
                ' height are swapped.
                Select Case info.Orientation.ToString()
                    Case "LeftTop", "RightTop", "RightBottom", "LeftBottom"
                        Dim t As Integer = w
                        w = h
                        h = t
                End Select
                Return New ImageDimensions With {
                    .Width = w,
                    .Height = h,
                    .FormatName = AssetScannerService.GetFormatLabel(Path.GetExtension(filePath))
                }
            Catch
                ' Any failure, such as an unreadable or unsupported file, becomes an empty size
                ' rather than an exception.
                Return ImageDimensions.Empty
            End Try
        End Function

        Public Function DecodeThumbnail(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult Implements IImageDecoder.DecodeThumbnail
            ' Requests below 32 pixels are raised to 32, so 10 becomes 32; previews use a floor of
            ' 128 instead.
            Return DecodeInternal(filePath, Math.Max(32, maxSidePixels), True, cancellationToken)
        End Function

        Public Function DecodePreview(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult Implements IImageDecoder.DecodePreview
            Return DecodeInternal(filePath, Math.Max(128, maxSidePixels), False, cancellationToken)
        End Function

    End Class
End Namespace
