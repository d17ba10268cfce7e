''' <summary>
''' Opens the main form on the UI thread through Ui.Run and checks its first state: inbox and
''' favorites roots in the tree, five top-level menus, a visible status strip, the empty overlay,
''' and a load-complete status caption.
''' </summary>
<Collection("App")>
Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensWithTreeMenusAndStatus()
        Dim env = New AppEnvironment()
        Ui.Run(Sub()
                   Using form = env.OpenMainForm()
                       Dim roots = form.treFolders.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
                       Assert.Equal({"インボックス（未整理）", "お気に入り一覧（★）"}, roots)
                       Dim menu = Ui.AllControls(form).OfType(Of MenuStrip)().Single()
                       Assert.Equal(5, menu.Items.Count)
                       Assert.True(Ui.AllControls(form).OfType(Of StatusStrip)().Single().Visible, "status strip")
                       Assert.True(form.pnlEmptyOverlay.Visible, "empty overlay")
                       Assert.StartsWith("読み込み完了", form.bsiStatusText.Caption)
                   End Using
               End Sub)
    End Sub
End Class
