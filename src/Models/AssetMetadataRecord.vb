' Persisted user data for one file, namely its favorite flag, tags, memo, and update time. IsEmpty
' tells whether a record carries any user data, and Clone gives a copy whose tag list is separate
' from the original.
Imports System
Imports System.Collections.Generic
Imports System.Linq

Namespace Models
''' <summary>
''' 実ファイルと一対一で結び付く、永続化対象のユーザー付加情報。
''' 
''' 画像実体の属性ではなく、資産管理上のお気に入り・タグ・メモを保持するため
''' AssetItem から分離している。
''' </summary>
Public Class AssetMetadataRecord

    ''' <summary>
    ''' 重要度が高い資産として扱うかを表すユーザー操作フラグ。
    ''' </summary>
    Public Property IsFavorite As Boolean

    ''' <summary>
    ''' 分類・検索のためにユーザーが付与したタグ群。
    ''' </summary>
    Public Property Tags As New List(Of String)()

    ''' <summary>
    ''' ユーザーが任意記入するメモ。
    ''' </summary>
    Public Property Memo As String = String.Empty

    ''' <summary>
    ''' 最終更新時刻（UTC）。
    ''' </summary>
    Public Property UpdatedAtUtc As DateTime = DateTime.UtcNow

    ''' <summary>
    ''' 既定値に近いだけの空レコードかを判定する。
    ''' </summary>
    Public Function IsEmpty() As Boolean
        ' UpdatedAtUtc is ignored here, and a memo of only whitespace counts as empty.
        Return Not IsFavorite AndAlso
               (Tags Is Nothing OrElse Tags.Count = 0) AndAlso
               String.IsNullOrWhiteSpace(Memo)
    End Function

    ''' <summary>
    ''' 設定画面での一時編集や外部受け渡し用に、コレクションを新規に複製する。
    ''' </summary>
    Public Function Clone() As AssetMetadataRecord
        ' Copying the list means edits to the clone's tags leave the original untouched. A null
        ' list becomes an empty one.
        Return New AssetMetadataRecord With {
            .IsFavorite = IsFavorite,
            .Tags = If(Tags Is Nothing, New List(Of String)(), New List(Of String)(Tags)),
            .Memo = If(Memo, String.Empty),
            .UpdatedAtUtc = UpdatedAtUtc
        }
    End Function

End Class
End Namespace
