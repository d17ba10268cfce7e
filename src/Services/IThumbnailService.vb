Imports System.Threading
Imports WebAssetVault.Models

Namespace Services

    ''' <summary>
    ''' サムネイルの取得・キャッシュとプレビュー用デコードを提供するサービス。
    ''' </summary>
    Public Interface IThumbnailService
        ReadOnly Property Decoder As IImageDecoder
        ReadOnly Property DiskCacheDirectory As String
        ''' <summary>
        ''' Synchronous lookup taking the same file arguments as GetThumbnailAsync; the dimensions
        ''' come back through the ByRef parameter beside the returned Bitmap.
        ''' </summary>
        Function TryGetMemoryThumbnail(filePath As String, fileSizeBytes As Long, lastWriteTimeUtc As Date, ByRef dimensions As ImageDimensions) As Bitmap
        Function GetThumbnailAsync(filePath As String, fileSizeBytes As Long, lastWriteTimeUtc As Date, cancellationToken As CancellationToken) As Task(Of ThumbnailResult)
        Function DecodePreviewAsync(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As Task(Of ThumbnailResult)
        Function GetDimensionsAsync(filePath As String, cancellationToken As CancellationToken) As Task(Of ImageDimensions)
        Sub InvalidateFile(filePath As String)
        Function ClearDiskCacheAsync() As Task(Of Integer)
        Function GetDiskCacheSizeBytes() As Long
        ''' <summary>
        ''' Dispose is an ordinary member here, not inherited from IDisposable, so a caller holding
        ''' only this interface calls it directly rather than through a Using block.
        ''' </summary>
        Sub Dispose()
    End Interface

End Namespace
