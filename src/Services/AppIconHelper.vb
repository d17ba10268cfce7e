Namespace Services

    ''' <summary>
    ''' 各フォームにアプリのアイコンを付ける。アイコン画像は同梱されていないため、
    ''' app_logo のプレースホルダー図形から作る。
    ''' </summary>
    Public NotInheritable Class AppIconHelper

        ''' <summary>
        ''' Created on the first successful call and then reused for every later form.
        ''' </summary>
        Private Shared _appIcon As Icon

        Private Sub New()
        End Sub

        Public Shared Sub ApplyFormIcon(form As Form)
            If form Is Nothing Then Return
            Try
                ' If rendering or conversion throws, _appIcon stays Nothing, so the next call
                ' tries again while the current form keeps its default icon.
                If _appIcon Is Nothing Then
                    Using bmp = SvgIconProvider.GetIcon("app_logo").Render(New Size(32, 32))
                        _appIcon = Icon.FromHandle(bmp.GetHicon())
                    End Using
                End If
                form.Icon = _appIcon
            Catch
                ' 既定のアイコンのまま続ける。
            End Try
        End Sub

    End Class

End Namespace
