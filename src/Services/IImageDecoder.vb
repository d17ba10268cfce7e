Imports System.Threading

Namespace Services

    ''' <summary>
    ''' 画像の寸法取得とサムネイル・プレビュー用の縮小デコードを行うデコーダー。
    ''' </summary>
    Public Interface IImageDecoder
        ReadOnly Property SupportedExtensions As IReadOnlyCollection(Of String)
        Function CanDecode(filePath As String) As Boolean
        Function ReadImageDimensions(filePath As String) As ImageDimensions
        ''' <summary>
        ''' Thumbnail and preview decoding share one signature: the long side is bounded by
        ''' maxSidePixels, the token lets a caller abandon the decode, and the outcome comes back as
        ''' a result object rather than a bare Bitmap.
        ''' </summary>
        Function DecodeThumbnail(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult
        Function DecodePreview(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult
    End Interface

End Namespace
