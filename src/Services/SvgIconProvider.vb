Imports DevExpress.Utils
Imports DevExpress.Utils.Svg

Namespace Services

    ''' <summary>
    ''' 画面のアイコン（SVG）をキーで返す。アイコンの原画は同梱されていないため、
    ''' 既知のキーにはすべて同じ簡素なプレースホルダー図形を返す。
    ''' </summary>
    Public NotInheritable Class SvgIconProvider

        Private Const PlaceholderSvg As String =
            "<svg xmlns=""http://www.w3.org/2000/svg"" viewBox=""0 0 16 16""><rect x=""2"" y=""2"" width=""12"" height=""12"" rx=""2"" fill=""none"" stroke=""#64748B"" stroke-width=""1.5""/></svg>"

        ''' <summary>
        ''' Ordinal comparison makes keys case-sensitive, so "Inbox" gives Nothing.
        ''' </summary>
        Private Shared ReadOnly KnownKeys As New HashSet(Of String)(StringComparer.Ordinal) From {
            "app_logo", "bg_checker", "bg_dark", "bg_white", "cancel", "clear_cache", "copy_image", "copy_path",
            "copy_tag", "edit_tags", "exit", "export_webp", "export_webp_white", "external_link", "filter_clear",
            "folder_open", "folder_plus", "import", "inbox", "info", "manual", "open_default", "refresh", "rename",
            "rename_white", "seo_white", "settings", "sidebar", "star", "trash", "tree_library", "undo", "unlink",
            "update_check", "zoom_actual", "zoom_fit"
        }

        ''' <summary>ツリー画像の並び（MainForm の IconIndex と対応）: 0 インボックス、1 お気に入り、2 ライブラリ、3 サブフォルダ。</summary>
        Private Shared ReadOnly TreeIconKeys As String() = {"inbox", "star", "tree_library", "folder_open"}

        Private Sub New()
        End Sub

        ''' <summary>既知のキーならアイコンを、そうでなければ Nothing を返す。</summary>
        Public Shared Function GetIcon(key As String) As SvgImage
            If key Is Nothing OrElse Not KnownKeys.Contains(key) Then Return Nothing
            ' Each call builds a new SvgImage, so callers never share one instance.
            Return New SvgImage(PlaceholderSvg)
        End Function

        Public Shared Sub PopulateTreeIcons(collection As SvgImageCollection)
            If collection Is Nothing Then Return
            ' Appended in array order, so the tree image index matches the position in
            ' TreeIconKeys only when the collection starts empty; every tree key is in KnownKeys,
            ' so no Nothing is added.
            For Each key In TreeIconKeys
                collection.Add(GetIcon(key))
            Next
        End Sub

    End Class

End Namespace
