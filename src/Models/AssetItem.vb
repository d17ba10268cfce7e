' Runtime display model for one asset in the grid and detail pane, holding file facts, user flags,
' and thumbnail state. Each setter compares the new value with the old one and stores it, turning
' null strings into empty ones. On a change it raises PropertyChanged for that property and for
' each derived text property that reads it, so bound views refresh computed columns. The derived
' read-only properties compute their text from the backing fields on every read. Tags is a plain
' mutable list, so callers that edit it in place must call NotifyTagsUpdated afterwards.
Imports System
Imports System.Drawing
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace Models
''' <summary>
''' GridView / 詳細パネル用の管理表示モデル。
''' 永続化記録ではなく、実行時の表示・操作状態を保持する。
''' </summary>
Public Class AssetItem
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Handlers run synchronously, on whatever thread calls a setter or NotifyTagsUpdated.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' String fields start empty and every string setter turns null into empty, so the string
    ''' getters never return Nothing.
    ''' </summary>
    Private _filePath As String = String.Empty
    Private _fileName As String = String.Empty
    Private _directoryPath As String = String.Empty
    Private _extension As String = String.Empty
    Private _formatLabel As String = String.Empty
    Private _fileSizeBytes As Long
    ''' <summary>
    ''' DateTime.MinValue is the unset value, which LastWriteTimeLocalText shows as "-".
    ''' </summary>
    Private _lastWriteTimeUtc As DateTime
    ''' <summary>
    ''' Width and height stay 0 until measured, and the derived texts treat any non-positive value
    ''' as not yet measured.
    ''' </summary>
    Private _width As Integer
    Private _height As Integer
    Private _isFavorite As Boolean
    ''' <summary>
    ''' The list is handed out by reference, so callers can change its contents without any
    ''' notification.
    ''' </summary>
    Private _tags As List(Of String) = New List(Of String)()
    Private _memo As String = String.Empty
    Private _thumbnailImage As Image
    Private _isThumbnailLoaded As Boolean
    Private _hasDecodeError As Boolean
    Private _decodeErrorMessage As String = String.Empty

    ''' <summary>
    ''' アセットのフルパス。一覧再列挙時の追跡キー。
    ''' </summary>
    Public Property FilePath As String
        Get
            Return _filePath
        End Get
        Set(value As String)
            ' The comparison is ordinal, so a change that differs only in letter case still raises
            ' a notification.
            If Not String.Equals(_filePath, value, StringComparison.Ordinal) Then
                _filePath = If(value, String.Empty)
                OnPropertyChanged(NameOf(FilePath))
            End If
        End Set
    End Property

    ''' <summary>表示用ファイル名。</summary>
    Public Property FileName As String
        Get
            Return _fileName
        End Get
        Set(value As String)
            If Not String.Equals(_fileName, value, StringComparison.Ordinal) Then
                _fileName = If(value, String.Empty)
                OnPropertyChanged(NameOf(FileName))
                ' DisplayTitle reads _fileName, so it must be announced whenever the name changes.
                OnPropertyChanged(NameOf(DisplayTitle))
            End If
        End Set
    End Property

    ''' <summary>所属フォルダのフルパス。</summary>
    Public Property DirectoryPath As String
        Get
            Return _directoryPath
        End Get
        Set(value As String)
            If Not String.Equals(_directoryPath, value, StringComparison.Ordinal) Then
                _directoryPath = If(value, String.Empty)
                OnPropertyChanged(NameOf(DirectoryPath))
            End If
        End Set
    End Property

    ''' <summary>拡張子（例：".png"）。</summary>
    Public Property Extension As String
        Get
            Return _extension
        End Get
        Set(value As String)
            If Not String.Equals(_extension, value, StringComparison.Ordinal) Then
                _extension = If(value, String.Empty)
                OnPropertyChanged(NameOf(Extension))
            End If
        End Set
    End Property

    ''' <summary>表示用フォーマット名（大文字拡張子。例："PNG"）。</summary>
    Public Property FormatLabel As String
        Get
            Return _formatLabel
        End Get
        Set(value As String)
            If Not String.Equals(_formatLabel, value, StringComparison.Ordinal) Then
                _formatLabel = If(value, String.Empty)
                OnPropertyChanged(NameOf(FormatLabel))
                ' DescriptionLine shows the format label only while the dimensions are unknown,
                ' but it is announced on every change.
                OnPropertyChanged(NameOf(DescriptionLine))
            End If
        End Set
    End Property

    ''' <summary>ファイルサイズ（バイト）。並び替えの数値キー。</summary>
    Public Property FileSizeBytes As Long
        Get
            Return _fileSizeBytes
        End Get
        Set(value As Long)
            If _fileSizeBytes <> value Then
                _fileSizeBytes = value
                OnPropertyChanged(NameOf(FileSizeBytes))
                OnPropertyChanged(NameOf(FileSizeText))
                OnPropertyChanged(NameOf(DescriptionLine))
            End If
        End Set
    End Property

    ''' <summary>表示用ファイルサイズ（"123 KB" 等）。</summary>
    Public ReadOnly Property FileSizeText As String
        Get
            ' Formatting is done by FormatByteSize on every read; for example, 1536 bytes gives
            ' "1.5 KB".
            Return FormatByteSize(_fileSizeBytes)
        End Get
    End Property

    ''' <summary>最終更新日時（UTC）。</summary>
    Public Property LastWriteTimeUtc As DateTime
        Get
            Return _lastWriteTimeUtc
        End Get
        Set(value As DateTime)
            If _lastWriteTimeUtc <> value Then
                _lastWriteTimeUtc = value
                OnPropertyChanged(NameOf(LastWriteTimeUtc))
                OnPropertyChanged(NameOf(LastWriteTimeLocalText))
            End If
        End Set
    End Property

    ''' <summary>表示用の更新日時（ローカル時刻・yyyy/MM/dd HH:mm）。</summary>
    Public ReadOnly Property LastWriteTimeLocalText As String
        Get
            If _lastWriteTimeUtc = DateTime.MinValue Then Return "-"
            ' Invariant culture keeps "/" as the date separator whatever the user's locale, giving
            ' output like "2024/01/31 09:05". The time shown is converted to the machine's local
            ' zone.
            Return _lastWriteTimeUtc.ToLocalTime().ToString("yyyy/MM/dd HH:mm", CultureInfo.InvariantCulture)
        End Get
    End Property

    Public Property Width As Integer
        Get
            Return _width
        End Get
        Set(value As Integer)
            If _width <> value Then
                _width = value
                OnPropertyChanged(NameOf(Width))
                OnPropertyChanged(NameOf(DimensionsText))
                OnPropertyChanged(NameOf(DescriptionLine))
            End If
        End Set
    End Property

    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(value As Integer)
            If _height <> value Then
                _height = value
                OnPropertyChanged(NameOf(Height))
                OnPropertyChanged(NameOf(DimensionsText))
                OnPropertyChanged(NameOf(DescriptionLine))
            End If
        End Set
    End Property

    ''' <summary>表示用寸法（"800 × 600 px" 等）。</summary>
    Public ReadOnly Property DimensionsText As String
        Get
            ' Both sides must be positive, so a width without a height still counts as unmeasured.
            If _width > 0 AndAlso _height > 0 Then
                Return String.Format(CultureInfo.InvariantCulture, "{0} × {1} px", _width, _height)
            End If

            ' Measured dimensions take priority over the decode-error flag, and "計測中..." shows
            ' only when neither applies.
            If _hasDecodeError Then Return "読込不可"
            Return "計測中..."
        End Get
    End Property

    Public Property IsFavorite As Boolean
        Get
            Return _isFavorite
        End Get
        Set(value As Boolean)
            If _isFavorite <> value Then
                _isFavorite = value
                OnPropertyChanged(NameOf(IsFavorite))
                OnPropertyChanged(NameOf(DisplayTitle))
            End If
        End Set
    End Property

    Public Property Tags As List(Of String)
        Get
            Return _tags
        End Get
        Set(value As List(Of String))
            ' There is no equality check here, so assigning even the same list raises both
            ' notifications again.
            _tags = If(value, New List(Of String)())
            OnPropertyChanged(NameOf(Tags))
            OnPropertyChanged(NameOf(TagsText))
        End Set
    End Property

    ''' <summary>表示用タグ列（"portrait, character" 等）。</summary>
    Public ReadOnly Property TagsText As String
        Get
            If _tags Is Nothing OrElse _tags.Count = 0 Then Return String.Empty
            ' For example, ["portrait", "character"] becomes "portrait, character".
            Return String.Join(", ", _tags)
        End Get
    End Property

    Public Property Memo As String
        Get
            Return _memo
        End Get
        Set(value As String)
            ' Null is turned into empty before comparing, so setting Nothing over an empty memo
            ' raises nothing.
            Dim safeValue As String = If(value, String.Empty)

            If Not String.Equals(_memo, safeValue, StringComparison.Ordinal) Then
                _memo = safeValue
                OnPropertyChanged(NameOf(Memo))
            End If
        End Set
    End Property

    ''' <summary>
    ''' GridView 表示・詳細プレビューに渡す縮小済みサムネイル。
    ''' 
    ''' 所有権はキャッシュ管理側に寄せ、AssetItem は破棄しない。
    ''' サムネイル再利用やキャッシュ退避時の二重解放を防ぐためである。
    ''' </summary>
    Public Property ThumbnailImage As Image
        Get
            Return _thumbnailImage
        End Get
        Set(value As Image)
            ' Identity is compared by reference, and the replaced image is left untouched.
            If Not ReferenceEquals(_thumbnailImage, value) Then
                _thumbnailImage = value
                OnPropertyChanged(NameOf(ThumbnailImage))
            End If
        End Set
    End Property

    Public Property IsThumbnailLoaded As Boolean
        Get
            Return _isThumbnailLoaded
        End Get
        Set(value As Boolean)
            If _isThumbnailLoaded <> value Then
                _isThumbnailLoaded = value
                OnPropertyChanged(NameOf(IsThumbnailLoaded))
            End If
        End Set
    End Property

    Public Property HasDecodeError As Boolean
        Get
            Return _hasDecodeError
        End Get
        Set(value As Boolean)
            If _hasDecodeError <> value Then
                _hasDecodeError = value
                OnPropertyChanged(NameOf(HasDecodeError))
                ' DimensionsText shows "読込不可" only while the dimensions are still unmeasured, so
                ' it depends on this flag.
                OnPropertyChanged(NameOf(DimensionsText))
            End If
        End Set
    End Property

    Public Property DecodeErrorMessage As String
        Get
            Return _decodeErrorMessage
        End Get
        Set(value As String)
            If Not String.Equals(_decodeErrorMessage, value, StringComparison.Ordinal) Then
                _decodeErrorMessage = If(value, String.Empty)
                OnPropertyChanged(NameOf(DecodeErrorMessage))
            End If
        End Set
    End Property

    Public ReadOnly Property DisplayTitle As String
        Get
            Return _fileName
        End Get
    End Property

    ''' <summary>
    ''' カードグリッドの説明行に表示する要約文字列。
    ''' </summary>
    Public ReadOnly Property DescriptionLine As String
        Get
            If _width > 0 AndAlso _height > 0 Then
                ' For example, 800×600 with 2048 bytes gives "800×600 · 2 KB".
                Return String.Format(CultureInfo.InvariantCulture, "{0}×{1} · {2}", _width, _height, FileSizeText)
            End If
            ' For example, unmeasured dimensions with label "PNG" and 512 bytes give "PNG · 512
            ' B".
            Return String.Format(CultureInfo.InvariantCulture, "{0} · {1}", _formatLabel, FileSizeText)
        End Get
    End Property

    ''' <summary>
    ''' タグリストを外部で変更した後に呼び出し、プロパティ変更通知を送る。
    ''' </summary>
    Public Sub NotifyTagsUpdated()
        ' List(Of String) raises no change events itself, so this is the only way bindings learn
        ' of in-place tag edits.
        OnPropertyChanged(NameOf(Tags))
        OnPropertyChanged(NameOf(TagsText))
    End Sub

    Public Shared Function FormatByteSize(bytes As Long) As String
        ' Negative sizes are shown as "0 B".
        If bytes < 0 Then Return "0 B"
        If bytes < 1024 Then Return String.Format(CultureInfo.InvariantCulture, "{0} B", bytes)

        ' Units are 1024-based, and anything of 1 MB or more stays in MB. For example, 1,572,864
        ' bytes gives 1536 KB, which is at least 1024, so the result is "1.5 MB".
        Dim value As Double = bytes / 1024.0
        If value < 1024 Then Return String.Format(CultureInfo.InvariantCulture, "{0:0.#} KB", value)

        Dim mb As Double = value / 1024.0
        Return String.Format(CultureInfo.InvariantCulture, "{0:0.##} MB", mb)
    End Function

    ''' <summary>
    ''' Every call in this class passes an explicit NameOf, so CallerMemberName fills the name only
    ''' when the argument is omitted.
    ''' </summary>
    Protected Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        ' In Visual Basic, RaiseEvent does nothing when no handler is attached.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
End Namespace
