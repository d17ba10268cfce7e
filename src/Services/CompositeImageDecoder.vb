' Routes every image request to one of three decoders chosen by the file extension, so callers can
' use a single IImageDecoder for all formats. The constructor builds the decoders once. The one
' Magick instance serves WebP and AVIF directly and is also handed to the GDI decoder as its
' fallback. Each public member goes through ResolveDecoder. An unknown or blank path yields
' Nothing there, which CanDecode reports as false, ReadImageDimensions as ImageDimensions.Empty,
' and the decode methods as a failure result instead of an exception.
Imports System.IO
Imports System.Threading

Namespace Services

    ''' <summary>
    ''' 拡張子ごとに最適なデコーダーへ委譲する合成デコーダー。
    ''' アプリケーション全体の画像読み込みアクセスポイントとして機能する。
    '''
    ''' 委譲ルール:
    '''   .svg          → SvgImageDecoder
    '''   .webp / .avif → MagickImageDecoder
    '''   PNG/JPEG/GIF/BMP/ICO → GdiImageDecoder (System.Drawing の GDI+、失敗時に MagickImageDecoder へフォールバック)
    '''
    ''' WebP / AVIF は GDI+ で読み込めないため Magick.NET が必要となる。
    ''' </summary>
    Public Class CompositeImageDecoder
        Implements IImageDecoder

        Private ReadOnly _svgDecoder As IImageDecoder
        Private ReadOnly _magickDecoder As IImageDecoder
        Private ReadOnly _gdiDecoder As IImageDecoder

        ''' <summary>
        ''' Lists the same nine extensions as the Case labels in ResolveDecoder, so adding a format
        ''' means changing both places or SupportedExtensions and CanDecode will disagree.
        ''' </summary>
        Private Shared ReadOnly _allExtensions As String() = {
            ".webp", ".avif",
            ".svg",
            ".png", ".jpg", ".jpeg", ".gif", ".bmp", ".ico"
        }

        Public Sub New()
            _svgDecoder = New SvgImageDecoder()
            _magickDecoder = New MagickImageDecoder()
            ' The GDI decoder receives the very instance stored in _magickDecoder, so its fallback
            ' reuses that decoder rather than creating a second one.
            _gdiDecoder = New GdiImageDecoder(_magickDecoder) ' GDI+ が失敗した際のフォールバックを渡す
        End Sub

        Public ReadOnly Property SupportedExtensions As IReadOnlyCollection(Of String) Implements IImageDecoder.SupportedExtensions
            Get
                Return _allExtensions
            End Get
        End Property

        Public Function CanDecode(filePath As String) As Boolean Implements IImageDecoder.CanDecode
            ' いずれかのデコーダーが対応すれば true
            Return ResolveDecoder(filePath) IsNot Nothing
        End Function

        Public Function ReadImageDimensions(filePath As String) As ImageDimensions Implements IImageDecoder.ReadImageDimensions
            Dim decoder As IImageDecoder = ResolveDecoder(filePath)
            Return If(decoder Is Nothing, ImageDimensions.Empty, decoder.ReadImageDimensions(filePath))
        End Function

        Public Function DecodeThumbnail(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult Implements IImageDecoder.DecodeThumbnail
            Dim decoder As IImageDecoder = ResolveDecoder(filePath)
            If decoder Is Nothing Then
                Return DecodedBitmapResult.CreateFailure("非対応のファイル形式です。")
            End If
            Return decoder.DecodeThumbnail(filePath, maxSidePixels, cancellationToken)
        End Function

        Public Function DecodePreview(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult Implements IImageDecoder.DecodePreview
            Dim decoder As IImageDecoder = ResolveDecoder(filePath)
            If decoder Is Nothing Then
                Return DecodedBitmapResult.CreateFailure("非対応のファイル形式です。")
            End If
            Return decoder.DecodePreview(filePath, maxSidePixels, cancellationToken)
        End Function

        ''' <summary>
        ''' ファイルパスに対して最適なデコーダーを返す。
        ''' </summary>
        Private Function ResolveDecoder(filePath As String) As IImageDecoder
            If String.IsNullOrWhiteSpace(filePath) Then Return Nothing
            ' The extension is lower-cased before matching, so "photo.JPG" picks the GDI decoder
            ' just as "photo.jpg" does; a path with no extension gives an empty string and falls
            ' to Case Else.
            Dim ext As String = Path.GetExtension(filePath).ToLowerInvariant()

            Select Case ext
                Case ".svg"
                    Return _svgDecoder

                Case ".webp", ".avif"
                    ' GDI+ は WebP / AVIF をデコードできない (Magick.NET が必須)
                    Return _magickDecoder

                Case ".png", ".jpg", ".jpeg", ".gif", ".bmp", ".ico"
                    ' PNG/JPEG/GIF/BMP/ICO は GDI+ のデコーダーを優先し、
                    ' 失敗時に Magick.NET へフォールバックする。
                    Return _gdiDecoder

                Case Else
                    Return Nothing

            End Select
        End Function

    End Class

End Namespace
