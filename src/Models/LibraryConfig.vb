Imports System
Imports System.Collections.Generic

Namespace Models
''' <summary>
''' 永続化対象の最小アプリ設定。
''' 
''' アセット一覧やサムネイルキャッシュ自体ではなく、次回起動時に必要になる
''' フォルダ一覧や表示設定、前回位置などのみを保持する。
''' </summary>
Public Class LibraryConfig

    ''' <summary>
    ''' 現行の設定スキーマバージョン。
    ''' </summary>
    Public Const CurrentSchemaVersion As Integer = 6

    ''' <summary>
    ''' 設定フォーマットのバージョン番号。
    ''' </summary>
    Public Property SchemaVersion As Integer = CurrentSchemaVersion

    ''' <summary>
    ''' メタデータ台帳の物理ルートとなる Inbox フォルダパス。
    ''' </summary>
    Public Property InboxPath As String = String.Empty

    ''' <summary>
    ''' 登録済みライブラリフォルダ一覧。
    ''' </summary>
    Public Property Libraries As New List(Of LibraryFolderEntry)()

    ''' <summary>
    ''' LibraryRoot などへのドロップ時の既定転送モード。
    ''' </summary>
    Public Property DefaultDropTransferMode As DropTransferMode = DropTransferMode.Copy

    ''' <summary>
    ''' GridView からアプリ外部へドラッグするときの既定転送モード。
    ''' </summary>
    Public Property DefaultDragOutTransferMode As DropTransferMode = DropTransferMode.Copy

    ''' <summary>
    ''' 表示用サムネイル辺長。
    ''' </summary>
    Public Property ThumbnailSize As Integer = 144

    ''' <summary>
    ''' プレビュー背景表現。
    ''' </summary>
    Public Property PreviewBackground As PreviewBackgroundMode = PreviewBackgroundMode.Checkerboard

    ''' <summary>
    ''' 左ペイン幅。0 は既定幅を意味する。
    ''' </summary>
    Public Property LeftPaneWidth As Integer = 0

    ''' <summary>
    ''' 右ペイン幅。0 は既定幅を意味する。
    ''' </summary>
    Public Property RightPaneWidth As Integer = 0

    ''' <summary>
    ''' メインウィンドウ位置の保存有無。
    ''' </summary>
    Public Property HasWindowLocation As Boolean = False

    ''' <summary>
    ''' メインウィンドウの X 座標。
    ''' </summary>
    Public Property WindowLeft As Integer = 0

    ''' <summary>
    ''' メインウィンドウの Y 座標。
    ''' </summary>
    Public Property WindowTop As Integer = 0

    ''' <summary>
    ''' メインウィンドウ幅。0 は既定サイズを意味する。
    ''' </summary>
    Public Property WindowWidth As Integer = 0

    ''' <summary>
    ''' メインウィンドウ高さ。0 は既定サイズを意味する。
    ''' </summary>
    Public Property WindowHeight As Integer = 0

    ''' <summary>
    ''' 前回ウィンドウが最大化表示だったか。
    ''' </summary>
    Public Property IsMaximized As Boolean = False

    ''' <summary>
    ''' 設定保存時点で選択中だったフォルダパス。
    ''' </summary>
    Public Property LastSelectedPath As String = String.Empty

End Class
End Namespace
