Imports System
Imports System.Drawing

Namespace Models
''' <summary>
''' サムネイル生成・取得処理の結果を呼び出し側へ返すためのモデル。
''' 
''' 失敗時も最低限必要なファイルパスとエラー文言を保持し、UI側が結果を組み立てやすいことを優先する。
''' </summary>
Public Class ThumbnailResult

    ''' <summary>
    ''' 対象ファイルのフルパス。
    ''' </summary>
    Public Property FilePath As String = String.Empty

    ''' <summary>
    ''' 処理成功時に返却するサムネイルイメージ。
    ''' </summary>
    Public Property ImageData As Bitmap

    ''' <summary>
    ''' 元画像またはメタデータから取得した幅。
    ''' </summary>
    Public Property SourceWidth As Integer

    ''' <summary>
    ''' 元画像またはメタデータから取得した高さ。
    ''' </summary>
    Public Property SourceHeight As Integer

    ''' <summary>
    ''' メモリキャッシュからヒットしたかどうか。
    ''' </summary>
    Public Property FromMemoryCache As Boolean

    ''' <summary>
    ''' ディスクキャッシュからヒットしたかどうか。
    ''' </summary>
    Public Property FromDiskCache As Boolean

    ''' <summary>
    ''' 処理成功かどうか。
    ''' </summary>
    Public Property Success As Boolean

    ''' <summary>
    ''' 失敗時の説明文。
    ''' </summary>
    Public Property ErrorMessage As String = String.Empty

    ''' <summary>
    ''' A Nothing path becomes empty. Only a Nothing message gets the default text; an empty message
    ''' stays empty. ImageData stays Nothing, and the dimensions and cache flags stay zero or False.
    ''' </summary>
    Public Shared Function CreateFailure(filePath As String, message As String) As ThumbnailResult
        Return New ThumbnailResult With {
            .FilePath = If(filePath, String.Empty),
            .Success = False,
            .ErrorMessage = If(message, "画像の読み込みに失敗しました。")
        }
    End Function

End Class
End Namespace
