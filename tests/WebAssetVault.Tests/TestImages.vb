Imports ImageMagick

''' <summary>テスト用の画像をその場で作る。バイナリはコミットしない。</summary>
Friend Module TestImages
    ''' <summary>
    ''' A GUID-named folder under the system temp path keeps tests apart; nothing here deletes it.
    ''' </summary>
    Friend Function NewTempDir() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "wav-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Friend Function WritePng(path As String, width As Integer, height As Integer) As String
        Return WriteBitmap(path, width, height, Color.CornflowerBlue, Imaging.ImageFormat.Png)
    End Function

    Friend Function WriteJpeg(path As String, width As Integer, height As Integer) As String
        Return WriteBitmap(path, width, height, Color.Orange, Imaging.ImageFormat.Jpeg)
    End Function

    ''' <summary>
    ''' Fills the whole bitmap with one color through GDI+ and saves it in the given format; the PNG
    ''' and JPEG callers differ only in color and format.
    ''' </summary>
    Private Function WriteBitmap(path As String, width As Integer, height As Integer, fill As Color, format As Imaging.ImageFormat) As String
        Using bmp As New Bitmap(width, height)
            Using g = Graphics.FromImage(bmp)
                g.Clear(fill)
            End Using
            bmp.Save(path, format)
        End Using
        Return path
    End Function

    ''' <summary>
    ''' CUInt throws OverflowException for a negative width or height before ImageMagick sees it.
    ''' </summary>
    Friend Function WriteMagick(path As String, width As Integer, height As Integer, format As MagickFormat) As String
        Using img As New MagickImage(MagickColors.SeaGreen, CUInt(width), CUInt(height))
            img.Write(path, format)
        End Using
        Return path
    End Function

    Friend Function WriteSvg(path As String, width As Integer, height As Integer) As String
        ' The {0} and {1} placeholders size both the svg element and its red rectangle, so the
        ' declared size matches the drawing.
        File.WriteAllText(path, String.Format("<svg xmlns=""http://www.w3.org/2000/svg"" width=""{0}"" height=""{1}""><rect width=""{0}"" height=""{1}"" fill=""red""/></svg>", width, height))
        Return path
    End Function
End Module
