Imports System
Imports System.Collections.Generic

Namespace Models
''' <summary>
''' Inbox 単位で永続化されるメタデータ台帳。
''' 
''' ルーズファイル（LibraryRoot 直下）のファイルパス→付加情報を一括保存する。
''' </summary>
Public Class AssetMetadataStore

    ''' <summary>
    ''' 台帳スキーマのバージョン番号。
    ''' </summary>
    Public Property SchemaVersion As Integer = 1

    ''' <summary>
    ''' Inbox 内ルーズファイルのフルパスを主キーとした付加情報辞書。
    ''' </summary>
    Public Property Records As New Dictionary(Of String, AssetMetadataRecord)(StringComparer.OrdinalIgnoreCase)

End Class
End Namespace
