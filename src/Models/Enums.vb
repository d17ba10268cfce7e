Namespace Models

''' <summary>左ペインツリーのノード種別。</summary>
Public Enum FolderNodeKind
    LibraryRoot
    SubFolder
    Inbox
    Favorites
End Enum

''' <summary>取り込み・ドラッグアウト時の転送モード。</summary>
Public Enum DropTransferMode
    Copy
    Move
End Enum

''' <summary>プレビュー背景。</summary>
Public Enum PreviewBackgroundMode
    Checkerboard
    White
    Dark
End Enum

''' <summary>一括リネームのプレビュー行の状態。</summary>
Public Enum RenameItemStatus
    ''' <summary>
    ''' Set when the computed name differs from the original by ordinal comparison; ResolveConflicts
    ''' may later turn such a row into AutoResolvedConflict or Error.
    ''' </summary>
    Ready
    ''' <summary>
    ''' Set when the computed name equals the original by ordinal comparison, so a change of case
    ''' alone still counts as a change; these rows reserve their current name first.
    ''' </summary>
    Unchanged
    AutoResolvedConflict
    ''' <summary>
    ''' Rows with this status are left out when the rename is executed.
    ''' </summary>
    [Error]
End Enum

''' <summary>WebP 書き出し先に同名ファイルがあるときの扱い。</summary>
Public Enum WebpConflictAction
    AutoNumber
    Overwrite
    Skip
End Enum

''' <summary>一括リネームの並び順。</summary>
Public Enum RenameSortOrder
    ''' <summary>
    ''' Keeps the incoming list order, since BuildPreview handles it in its fallback branch, and
    ''' sequence numbers follow that order.
    ''' </summary>
    CurrentOrder
    FileNameAsc
    LastWriteTimeAsc
End Enum

''' <summary>形式フィルター。</summary>
Public Enum AssetFormatFilter
    All
    WebP
    Avif
    Svg
    Png
    Jpg
    Gif
    Bmp
    Ico
End Enum

''' <summary>サイズフィルター。</summary>
Public Enum SizeFilterMode
    All
    AtLeast50KB
    AtLeast100KB
    AtLeast200KB
    AtLeast500KB
    AtLeast1MB
    Under200KB
End Enum

''' <summary>一覧の並び替えキー。</summary>
Public Enum SortField
    FileName
    FileSize
    Format
    LastWriteTime
End Enum

''' <summary>連番を付ける位置。</summary>
Public Enum SequencePosition
    Prefix
    ''' <summary>
    ''' The fallback branch in ComputeNewFileName, so any value not handled there also appends the
    ''' number.
    ''' </summary>
    Suffix
    ReplaceBaseName
End Enum

End Namespace
