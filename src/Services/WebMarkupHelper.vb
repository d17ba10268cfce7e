' Builds HTML <img> markup from file paths and passes text, images, files, folders and URLs to the
' clipboard or the Windows shell. BuildImgTags joins the output of BuildImgTag, and every method
' that opens something goes through StartAndRelease, which starts a process and disposes the
' returned handle at once. The clipboard methods retry and report the outcome as a Boolean. The
' open methods swallow failures, returning False or nothing at all. The class holds no state.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Namespace Services
''' <summary>
''' Web作成向け運用支援:
''' HTML出力やクリップボードコピーに使える文字列を組み立て、ファイル・フォルダ・URLを開く。
''' </summary>
Public NotInheritable Class WebMarkupHelper
    ''' <summary>
    ''' The private constructor keeps the class from being instantiated, so it is used only through
    ''' its Shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' 単一ファイル向けの &lt;img&gt; タグ文字列を返す。
    ''' </summary>
    Public Shared Function BuildImgTag(filePath As String, width As Integer, height As Integer) As String
        ' Only the file-name part is kept and HTML-encoded, and a Nothing path gives an empty src,
        ' so "C:\img\a&b.png" becomes src="a&amp;b.png".
        Dim fileName = WebUtility.HtmlEncode(Path.GetFileName(If(filePath, String.Empty)))
        ' Size attributes are written only when both values are positive, so width 300 with height
        ' 0 falls back to the tag without them.
        If width > 0 AndAlso height > 0 Then
            Return String.Format(CultureInfo.InvariantCulture, "<img src=""{0}"" width=""{1}"" height=""{2}"" alt="""" loading=""lazy"">", fileName, width, height)
        End If

        Return String.Format(CultureInfo.InvariantCulture, "<img src=""{0}"" alt="""" loading=""lazy"">", fileName)
    End Function

    ''' <summary>
    ''' 複数ファイル向けの &lt;img&gt; タグ列を改行区切りで返す。
    ''' </summary>
    Public Shared Function BuildImgTags(items As IEnumerable(Of Tuple(Of String, Integer, Integer))) As String
        If items Is Nothing Then
            Return String.Empty
        End If

        Dim sb As New StringBuilder()
        For Each item In items
            ' A line break goes only between tags, so there is no trailing newline, and an empty
            ' sequence yields an empty string.
            If sb.Length > 0 Then
                sb.AppendLine()
            End If

            sb.Append(BuildImgTag(item.Item1, item.Item2, item.Item3))
        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' テキストをClipboardへコピーする（失敗時は自動リトライ）。
    ''' </summary>
    Public Shared Function CopyTextToClipboard(text As String) As Boolean
        If text Is Nothing Then
            text = String.Empty
        End If

        ' Another process can hold the clipboard open for a moment, so a failed set is retried up
        ' to five times with a 40 ms pause after each failure.
        For attempt = 1 To 5
            Try
                Clipboard.SetText(text, TextDataFormat.UnicodeText)
                Return True
            Catch
                Thread.Sleep(40)
            End Try
        Next

        ' After five failures the caller gets False instead of an exception.
        Return False
    End Function

    ''' <summary>
    ''' 画像をClipboardへコピーする（失敗時は自動リトライ）。
    ''' </summary>
    Public Shared Function CopyImageToClipboard(image As Image) As Boolean
        If image Is Nothing Then
            Return False
        End If

        For attempt = 1 To 5
            Try
                Clipboard.SetImage(image)
                Return True
            Catch
                Thread.Sleep(40)
            End Try
        Next

        Return False
    End Function

    ''' <summary>
    ''' OSに関連付けられた既定アプリでファイルを開く。
    ''' </summary>
    Public Shared Function OpenFileWithDefaultApp(filePath As String) As Boolean
        If String.IsNullOrWhiteSpace(filePath) OrElse Not File.Exists(filePath) Then
            Return False
        End If

        Try
            ' UseShellExecute is required so that a document path opens in its associated
            ' application rather than being run as an executable.
            StartAndRelease(New ProcessStartInfo(filePath) With {.UseShellExecute = True})
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 開いたプロセスは待たずに直ちに破棄する。
    ''' </summary>
    Private Shared Sub StartAndRelease(psi As ProcessStartInfo)
        ' The Using block has an empty body, so the Process handle is disposed immediately and the
        ' started program keeps running. A Nothing result from Process.Start is also accepted.
        Using Process.Start(psi)
        End Using
    End Sub

    ''' <summary>
    ''' エクスプローラーを開いてファイルをハイライトする。
    ''' ファイルが存在しない場合は親フォルダを開く。
    ''' </summary>
    Public Shared Sub OpenInExplorerSelect(filePath As String)
        If String.IsNullOrWhiteSpace(filePath) Then Return
        Try
            If File.Exists(filePath) Then
                ' The "/select," switch with a quoted path makes Explorer open the containing
                ' folder with the file highlighted, and the quotes keep paths with spaces intact.
                StartAndRelease(New ProcessStartInfo("explorer.exe", "/select,""" & filePath & """"))
            Else
                ' If the parent folder does not exist either, nothing is opened and no error is
                ' reported.
                Dim dir = Path.GetDirectoryName(filePath)
                If Not String.IsNullOrEmpty(dir) AndAlso Directory.Exists(dir) Then
                    StartAndRelease(New ProcessStartInfo("explorer.exe", """" & dir & """"))
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' エクスプローラーでフォルダを開く。
    ''' </summary>
    Public Shared Sub OpenFolderInExplorer(folderPath As String)
        If String.IsNullOrWhiteSpace(folderPath) Then Return
        If Not Directory.Exists(folderPath) Then Return
        Try
            StartAndRelease(New ProcessStartInfo("explorer.exe", """" & folderPath & """"))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' URLを既定ブラウザで開く。
    ''' </summary>
    Public Shared Sub OpenUrlInBrowser(url As String)
        If String.IsNullOrWhiteSpace(url) Then Return
        Try
            ' Shell execute hands the URL to whatever handler the system has registered for its
            ' scheme.
            StartAndRelease(New ProcessStartInfo(url) With {.UseShellExecute = True})
        Catch
        End Try
    End Sub

End Class
End Namespace
