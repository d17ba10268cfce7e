Imports ImageMagick

<Collection("App")>
Public Class DecoderTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test writes into its own temporary
    ''' folder.
    ''' </summary>
    Private ReadOnly _dir As String = NewTempDir()
    Private ReadOnly _decoder As New CompositeImageDecoder()

    <Fact>
    Public Sub EveryFormatIsMeasuredAndDecodedWithinTheCap()
        Dim files = {
            WritePng(Path.Combine(_dir, "a.png"), 400, 200),
            WriteJpeg(Path.Combine(_dir, "b.jpg"), 400, 200),
            WriteSvg(Path.Combine(_dir, "c.svg"), 400, 200),
            WriteMagick(Path.Combine(_dir, "d.webp"), 400, 200, MagickFormat.WebP),
            WriteMagick(Path.Combine(_dir, "e.avif"), 400, 200, MagickFormat.Avif)
        }
        For Each f In files
            Dim dims = _decoder.ReadImageDimensions(f)
            Assert.True(dims.Width = 400 AndAlso dims.Height = 200, f & " " & dims.Width & "x" & dims.Height)
            ' A 100-pixel cap on a 400x200 image scales the longer side to 100 and the height by
            ' the same factor of 0.25 to 50, while SourceWidth still reports the original 400.
            Dim result = _decoder.DecodeThumbnail(f, 100, CancellationToken.None)
            Assert.True(result.Success, f & ": " & result.ErrorMessage)
            Assert.Equal(100, result.ImageData.Width)
            Assert.Equal(50, result.ImageData.Height)
            Assert.Equal(400, result.SourceWidth)
        Next
    End Sub

    <Fact>
    Public Sub EmptyAndCorruptFilesGiveFailureResults()
        ' Zero-byte files are checked through DecodePreview; the thumbnail and dimension checks
        ' are made on the corrupt files below.
        For Each name In {"empty.webp", "empty.png", "empty.svg"}
            File.WriteAllBytes(Path.Combine(_dir, name), New Byte() {})
            Assert.False(_decoder.DecodePreview(Path.Combine(_dir, name), 200, CancellationToken.None).Success, name)
        Next
        ' The same non-image text is stored under four extensions, so each decoder must reject the
        ' content whatever the file name, and still return a non-empty message and invalid
        ' dimensions.
        For Each name In {"bad.webp", "bad.png", "bad.svg", "bad.avif"}
            File.WriteAllText(Path.Combine(_dir, name), "not an image <<<")
            Dim r = _decoder.DecodeThumbnail(Path.Combine(_dir, name), 200, CancellationToken.None)
            Assert.False(r.Success, name)
            Assert.False(String.IsNullOrEmpty(r.ErrorMessage))
            Assert.False(_decoder.ReadImageDimensions(Path.Combine(_dir, name)).IsValid, name)
        Next
    End Sub

    <Fact>
    Public Sub MagickRuntimeIsAvailable()
        Dim message As String = Nothing
        Assert.True(MagickNativeLoader.VerifyRuntimeAvailable(message), message)
    End Sub
End Class
