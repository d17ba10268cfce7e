Imports WebAssetVault.Models

Namespace Services

    ''' <summary>
    ''' メインウィンドウの位置・サイズの復元と保存、ダイアログの表示位置を扱う。
    ''' </summary>
    Public NotInheritable Class FormLocationHelper

        Private Sub New()
        End Sub

        ''' <summary>
        ''' 保存された位置がいずれかの画面に収まるならそれを、そうでなければ既定サイズを画面中央に置く。
        ''' </summary>
        Public Shared Sub ApplyMainFormLocation(form As Form, config As LibraryConfig, defaultWidth As Integer, defaultHeight As Integer)
            If form Is Nothing Then Return
            form.StartPosition = FormStartPosition.Manual
            ' Saved bounds are used only when the flag is set and both sizes are positive, so a
            ' config with no stored size, or a zero width, falls through to the centred default.
            If config IsNot Nothing AndAlso config.HasWindowLocation AndAlso config.WindowWidth > 0 AndAlso config.WindowHeight > 0 Then
                Dim saved As New Rectangle(config.WindowLeft, config.WindowTop, config.WindowWidth, config.WindowHeight)
                ' Touching any working area is enough, so a window partly off-screen is restored
                ' as saved, and one wholly outside every screen gets the default.
                If Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(saved)) Then
                    form.Bounds = saved
                    ' Bounds are set before maximizing, so restoring the window returns to the
                    ' saved rectangle.
                    If config.IsMaximized Then form.WindowState = FormWindowState.Maximized
                    Return
                End If
            End If

            Dim area = Screen.PrimaryScreen.WorkingArea
            ' Default size is clamped to the primary working area and centred; for an area of 1920
            ' by 1040 at the origin and a default of 1280 by 800, the form lands at left 320, top
            ' 120.
            Dim width = Math.Min(defaultWidth, area.Width)
            Dim height = Math.Min(defaultHeight, area.Height)
            form.Bounds = New Rectangle(area.Left + (area.Width - width) \ 2, area.Top + (area.Height - height) \ 2, width, height)
        End Sub

        ''' <summary>通常表示時の位置・サイズと最大化状態を設定へ書き戻す（ファイル保存は呼出元）。</summary>
        Public Shared Sub SaveMainFormLocation(form As Form, config As LibraryConfig)
            If form Is Nothing OrElse config Is Nothing Then Return
            ' When maximized or minimized, RestoreBounds holds the normal rectangle, so the
            ' full-screen size is never saved as the normal size.
            Dim normal = If(form.WindowState = FormWindowState.Normal, form.Bounds, form.RestoreBounds)
            config.HasWindowLocation = True
            config.WindowLeft = normal.Left
            config.WindowTop = normal.Top
            config.WindowWidth = normal.Width
            config.WindowHeight = normal.Height
            config.IsMaximized = (form.WindowState = FormWindowState.Maximized)
        End Sub

        ''' <summary>ダイアログをオーナーの左上から offset だけずらし、作業領域の内側に収める。</summary>
        Public Shared Sub ApplyChildFormLocation(form As Form, owner As Form, offset As Integer)
            If form Is Nothing Then Return
            form.StartPosition = FormStartPosition.Manual
            ' The dialog is kept on its owner's screen; without an owner it is centred on the
            ' primary screen.
            Dim area = If(owner IsNot Nothing, Screen.FromControl(owner), Screen.PrimaryScreen).WorkingArea
            Dim x, y As Integer
            If owner IsNot Nothing Then
                x = owner.Left + offset
                y = owner.Top + offset
            Else
                x = area.Left + (area.Width - form.Width) \ 2
                y = area.Top + (area.Height - form.Height) \ 2
            End If
            ' Min keeps the right edge inside, then Max keeps the left edge inside and wins when
            ' the form is wider than the area; area 0 to 1920, owner left 1800, offset 30, width
            ' 400 gives Min(1830, 1520) = 1520.
            x = Math.Max(area.Left, Math.Min(x, area.Right - form.Width))
            y = Math.Max(area.Top, Math.Min(y, area.Bottom - form.Height))
            form.Location = New Point(x, y)
        End Sub

    End Class

End Namespace
