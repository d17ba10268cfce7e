Imports System.Drawing

Namespace Services

    ''' <summary>
    ''' 画像の幅・高さと形式名。
    ''' <see cref="ImageDimensions.IsValid"/> で規格外を弾く。
    ''' </summary>
    Public Structure ImageDimensions
        Public Property Width As Integer
        Public Property Height As Integer
        ''' <summary>表示用（"PNG" など）。</summary>
        Public Property FormatName As String

        ''' <summary>
        ''' Empty fails this check, so both decoders use Empty as their failure value.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                ' Both sides must be positive, so a zero or negative width or height (for example
                ' 0 x 480) makes the value invalid; FormatName is not checked.
                Return Width > 0 AndAlso Height > 0
            End Get
        End Property

        Public Shared ReadOnly Property Empty As ImageDimensions
            Get
                ' A new value is built on each call, with zero sizes and an empty format name, so
                ' IsValid reports False for it.
                Return New ImageDimensions With {.Width = 0, .Height = 0, .FormatName = String.Empty}
            End Get
        End Property
    End Structure

    ''' <summary>デコード結果。所有するBitmapの破棄は呼出元。</summary>
    Public Class DecodedBitmapResult
        Public Property ImageData As Bitmap
        Public Property SourceWidth As Integer
        Public Property SourceHeight As Integer
        Public Property Success As Boolean
        ''' <summary>
        ''' Starts as an empty string, so a result built without a message never holds Nothing here.
        ''' </summary>
        Public Property ErrorMessage As String = String.Empty

        ''' <summary>
        ''' Sets Success to False and leaves ImageData as Nothing. A Nothing message falls back to
        ''' the default text, while an empty string is kept as it is.
        ''' </summary>
        Public Shared Function CreateFailure(message As String) As DecodedBitmapResult
            Return New DecodedBitmapResult With {
                .Success = False,
                .ErrorMessage = If(message, "画像のデコードに失敗しました。")
            }
        End Function
    End Class

End Namespace
