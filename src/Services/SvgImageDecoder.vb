' Turns SVG files into bitmaps with the Svg library. Each call reads the whole file into memory
' and parses it through an XmlReader that skips DTDs and has no resolver. A pixel size is then
' taken from the declared width and height, the viewBox, the drawn bounds, or a 512×512 default.
' Decoding fits that size to the requested maximum side, upscaling small drawings, renders it, and
' copies the result into a 32bpp ARGB bitmap. Errors come back as failure results; only
' cancellation propagates as an exception.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports System.Xml

Namespace Services
    ''' <summary>
    ''' <see href="https://github.com/vvvv/Svg">Svg.Custom</see> によるSVGデコード。
    ''' 不正なXML等は <see cref="DecodedBitmapResult"/>.CreateFailure として返し、未処理例外をスローしません。
    ''' </summary>
    Public Class SvgImageDecoder
        Implements IImageDecoder

        Private Shared ReadOnly _extensions As String() = {".svg"}

        ''' <summary>0バイトのファイルを読み込んだときのエラー文言。</summary>
        Friend Const EmptyFileMessage As String =
            "ファイルが空（0バイト）のため読み込めません。"

        Shared Sub New()
            Try
                ' These shared settings apply to every document the library opens, so rendering
                ' draws only on the file's own content and fetches no external images, elements or
                ' entities.
                Svg.SvgDocument.ResolveExternalImages = Svg.ExternalType.None
                Svg.SvgDocument.ResolveExternalElements = Svg.ExternalType.None
                Svg.SvgDocument.ResolveExternalXmlEntites = Svg.ExternalType.None
            Catch
                ' 未サポートな古い版向けの保険
            End Try
        End Sub

        Public ReadOnly Property SupportedExtensions As IReadOnlyCollection(Of String) Implements IImageDecoder.SupportedExtensions
            Get
                Return _extensions
            End Get
        End Property

        Public Function CanDecode(filePath As String) As Boolean Implements IImageDecoder.CanDecode
            If String.IsNullOrWhiteSpace(filePath) Then
                Return False
            End If
            ' Only the .svg extension matches, ignoring case, so "logo.SVG" is accepted and
            ' ".svgz" is not.
            Return String.Equals(Path.GetExtension(filePath), ".svg", StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function ReadImageDimensions(filePath As String) As ImageDimensions Implements IImageDecoder.ReadImageDimensions
            Try
                ' An empty file makes LoadSvgDocumentSafe throw, and the Catch turns that into an
                ' empty size like any other parse error.
                Dim doc As Svg.SvgDocument = LoadSvgDocumentSafe(filePath)
                If doc Is Nothing Then
                    Return ImageDimensions.Empty
                End If
                Dim sz = ResolveSvgPixelDimensions(doc)
                Return New ImageDimensions With {
                    .Width = sz.Width,
                    .Height = sz.Height,
                    .FormatName = "SVG"
                }
            Catch
                Return ImageDimensions.Empty
            End Try
        End Function

        Public Function DecodeThumbnail(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult Implements IImageDecoder.DecodeThumbnail
            Return DecodeSvgInternal(filePath, Math.Max(32, maxSidePixels), cancellationToken)
        End Function

        Public Function DecodePreview(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult Implements IImageDecoder.DecodePreview
            Return DecodeSvgInternal(filePath, Math.Max(128, maxSidePixels), cancellationToken)
        End Function

        Private Shared Function DecodeSvgInternal(filePath As String, maxSidePixels As Integer, cancellationToken As CancellationToken) As DecodedBitmapResult
            ' Cancellation is checked before the file is read and again after parsing, before the
            ' costlier render.
            cancellationToken.ThrowIfCancellationRequested()
            Try
                Dim doc As Svg.SvgDocument = LoadSvgDocumentSafe(filePath)
                If doc Is Nothing Then
                    Return DecodedBitmapResult.CreateFailure("SVGファイルを解析できませんでした。")
                End If
                cancellationToken.ThrowIfCancellationRequested()
                Dim natural As Size = ResolveSvgPixelDimensions(doc)
                ' Upscaling is allowed, so a 24×24 icon with a 256 limit scales by 256/24 to
                ' 256×256, while 1000×500 with a 200 limit scales by 0.2 to 200×100.
                Dim fit As Size = ComputeFitSize(natural.Width, natural.Height, maxSidePixels, True)
                Dim raw As Bitmap = doc.Draw(fit.Width, fit.Height)
                If raw Is Nothing Then
                    Return DecodedBitmapResult.CreateFailure("SVGのレンダリングに失敗しました。")
                End If
                Try
                    ' 未描画領域を透明にしてから32bpp ARGBへコピーする
                    Dim safe As Bitmap = EnsureArgb32Copy(raw)
                    ' The reported source size is the natural size, not the rendered one; the
                    ' returned bitmap is a separate copy, and the raw render is disposed in
                    ' Finally either way.
                    Return New DecodedBitmapResult With {
                        .ImageData = safe,
                        .SourceWidth = natural.Width,
                        .SourceHeight = natural.Height,
                        .Success = True
                    }
                Finally
                    raw.Dispose()
                End Try
            Catch ex As OperationCanceledException
                ' Rethrown so callers see cancellation rather than a failure result; this Catch
                ' must stay ahead of the general Exception handler, which would otherwise absorb
                ' it.
                Throw
            Catch ex As InvalidDataException
                ' Passes on the empty-file message from LoadSvgDocumentSafe unchanged.
                Return DecodedBitmapResult.CreateFailure(ex.Message)
            Catch ex As IOException
                Return DecodedBitmapResult.CreateFailure("ファイルを開けませんでした（他のアプリで使用中か、アクセスできない場所の可能性があります）。詳細: " & ex.Message)
            Catch ex As UnauthorizedAccessException
                Return DecodedBitmapResult.CreateFailure("ファイルを開けませんでした（他のアプリで使用中か、アクセスできない場所の可能性があります）。詳細: " & ex.Message)
            Catch ex As Exception
                Return DecodedBitmapResult.CreateFailure("SVGを読み込めませんでした（記述の誤りや破損の可能性があります）。詳細: " & ex.Message)
            End Try
        End Function

        Private Shared Function LoadSvgDocumentSafe(filePath As String) As Svg.SvgDocument
            ' Reading all bytes up front closes the file before parsing and lets a 0-byte file get
            ' its own message instead of an XML error.
            Dim bytes As Byte() = System.IO.File.ReadAllBytes(filePath)
            If bytes.Length = 0 Then
                Throw New InvalidDataException(EmptyFileMessage)
            End If
            Using ms As New MemoryStream(bytes, writable:=False)
                ' DTDs are skipped and no resolver is set, so entity declarations and external
                ' references are not fetched; comments and processing instructions are dropped.
                Dim settings As New XmlReaderSettings With {
                    .DtdProcessing = DtdProcessing.Ignore,
                    .XmlResolver = Nothing,
                    .IgnoreComments = True,
                    .IgnoreProcessingInstructions = True
                }
#Disable Warning CA3075
                Using xr As XmlReader = XmlReader.Create(ms, settings)
                    Return Svg.SvgDocument.Open(Of Svg.SvgDocument)(xr)
                End Using
#Enable Warning CA3075
            End Using
        End Function

        Private Shared Function ResolveSvgPixelDimensions(doc As Svg.SvgDocument) As Size
            Try
                Dim declaredSize As SizeF = doc.GetDimensions()
                ' Each source sits in its own Try so a throw falls through to the next; declared
                ' sizes below 1 or NaN are rejected, and CInt rounds, so 100.6 becomes 101.
                If declaredSize.Width >= 1.0F AndAlso declaredSize.Height >= 1.0F AndAlso Not Single.IsNaN(declaredSize.Width) AndAlso Not Single.IsNaN(declaredSize.Height) Then
                    Return New Size(Math.Max(1, CInt(declaredSize.Width)), Math.Max(1, CInt(declaredSize.Height)))
                End If
            Catch
            End Try
            Try
                ' Used when width and height are missing or unusable; a viewBox of 0 0 48 24 gives
                ' 48×24.
                If doc.ViewBox.Width > 0 AndAlso doc.ViewBox.Height > 0 Then
                    Return New Size(Math.Max(1, CInt(doc.ViewBox.Width)), Math.Max(1, CInt(doc.ViewBox.Height)))
                End If
            Catch
            End Try
            Try
                Dim b As RectangleF = doc.Bounds
                If b.Width >= 1.0F AndAlso b.Height >= 1.0F Then
                    Return New Size(Math.Max(1, CInt(b.Width)), Math.Max(1, CInt(b.Height)))
                End If
            Catch
            End Try
            ' Fallback when no source yields a usable size.
            Return New Size(512, 512)
        End Function

        Friend Shared Function ComputeFitSize(srcWidth As Integer, srcHeight As Integer, maxSide As Integer, allowUpscale As Boolean) As Size
            ' Zero or negative sizes become 1 and the limit is never below 16, which keeps the
            ' divisions below defined.
            Dim w As Integer = Math.Max(1, srcWidth)
            Dim h As Integer = Math.Max(1, srcHeight)
            Dim m As Integer = Math.Max(16, maxSide)
            ' Without upscaling, an image that already fits is returned as is, so 100×50 with
            ' limit 200 stays 100×50.
            If Not allowUpscale AndAlso w <= m AndAlso h <= m Then
                Return New Size(w, h)
            End If
            ' The smaller ratio keeps the aspect ratio and puts the constraining side at the
            ' limit; each side is rounded by CInt and held at least 1, so 3000×10 at 100 gives
            ' 100×1, not 100×0.
            Dim scale As Double = Math.Min(m / w, m / h)
            Return New Size(
                Math.Max(1, CInt(w * scale)),
                Math.Max(1, CInt(h * scale)))
        End Function

        Friend Shared Function EnsureArgb32Copy(source As Image) As Bitmap
            Dim bmp As New Bitmap(Math.Max(1, source.Width), Math.Max(1, source.Height), PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(bmp)
                ' Cleared to transparent and drawn with SourceCopy, so the source's alpha replaces
                ' destination pixels instead of blending with them.
                g.Clear(Color.Transparent)
                g.CompositingMode = CompositingMode.SourceCopy
                g.CompositingQuality = CompositingQuality.HighQuality
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.SmoothingMode = SmoothingMode.HighQuality
                ' Drawn at the target's size, which equals the source's, so the pixels are copied
                ' without scaling.
                g.DrawImage(source, 0, 0, bmp.Width, bmp.Height)
            End Using
            Return bmp
        End Function

    End Class
End Namespace
