Imports System

Namespace Models
''' <summary>
''' 永続化対象のライブラリフォルダ定義。
''' 
''' Inbox とユーザー追加ライブラリフォルダを同一スキーマで保持する。
''' </summary>
Public Class LibraryFolderEntry

    ''' <summary>
    ''' ツリー上の表示名。
    ''' </summary>
    Public Property Name As String = String.Empty

    ''' <summary>
    ''' フォルダのフルパス。
    ''' </summary>
    Public Property Path As String = String.Empty

End Class
End Namespace
