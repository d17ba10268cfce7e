Imports System

Namespace Models
''' <summary>
''' 左ペインツリーを構成する1ノード分のモデル。
''' </summary>
Public Class FolderTreeNode

    ''' <summary>
    ''' ノードの一意キー。
    ''' </summary>
    Public Property NodeId As String = String.Empty

    ''' <summary>
    ''' 親ノードのキー。
    ''' </summary>
    Public Property ParentId As String = String.Empty

    ''' <summary>
    ''' ツリー上の表示名。
    ''' </summary>
    Public Property DisplayName As String = String.Empty

    ''' <summary>
    ''' 物理フォルダのフルパス。
    ''' </summary>
    Public Property FullPath As String = String.Empty

    ''' <summary>
    ''' ノード種別。
    ''' </summary>
    Public Property NodeKind As FolderNodeKind = FolderNodeKind.SubFolder

    ''' <summary>
    ''' プレースホルダノードかどうか。
    ''' </summary>
    Public Property IsPlaceholder As Boolean = False

    ''' <summary>
    ''' 子ノード要求を既に送ったか。
    ''' </summary>
    Public Property IsChildrenLoaded As Boolean = False

    ''' <summary>
    ''' ツリーに紐づけるアイコンインデックス。
    ''' </summary>
    Public Property IconIndex As Integer = 0

    ''' <summary>
    ''' 現在 IO 不能として扱うノードかどうか。
    ''' 
    ''' 外部ストレージ接続切断や権限喪失など、一時的な利用不能状態を表す。
    ''' </summary>
    Public Property IsUnavailable As Boolean = False

    ''' <summary>
    ''' 物理フォルダ操作の対象にしてよい通常フォルダかどうかを表す。
    ''' 
    ''' プレースホルダや利用不能ノードは物理操作対象ではない。
    ''' </summary>
    Public ReadOnly Property IsPhysicalFolder As Boolean
        Get
            ' All four conditions must hold. Kinds other than Inbox, LibraryRoot and SubFolder are
            ' never physical, even when they have a path. A whitespace-only path also excludes the
            ' node.
            Return Not IsPlaceholder AndAlso
                   Not IsUnavailable AndAlso
                   (NodeKind = Models.FolderNodeKind.Inbox OrElse NodeKind = Models.FolderNodeKind.LibraryRoot OrElse NodeKind = Models.FolderNodeKind.SubFolder) AndAlso
                   Not String.IsNullOrWhiteSpace(FullPath)
        End Get
    End Property

End Class
End Namespace
