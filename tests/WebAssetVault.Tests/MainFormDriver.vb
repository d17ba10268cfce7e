Imports System.Reflection
Imports WebAssetVault.Models

''' <summary>Drives the main window the way a user does: tree nodes focused, tiles clicked, keys sent.</summary>
Friend Module MainFormDriver
    ''' <summary>
    ''' Polls nothing itself: it reads the status caption once and is True only when the caption
    ''' starts with one of two fixed prefixes, compared ordinally. Any other caption, such as one
    ''' shown while loading is under way, gives False, so callers wrap it in Ui.WaitFor.
    ''' </summary>
    Friend Function IsLoaded(form As MainForm) As Boolean
        Dim status = form.bsiStatusText.Caption
        Return status.StartsWith("読み込み完了", StringComparison.Ordinal) OrElse status.StartsWith("準備完了（", StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' Breadth-first search: the roots are queued first and each dequeued node appends its
    ''' children, so the shallowest match wins. A node whose Tag is not a FolderTreeNode is skipped,
    ''' but its children are still searched. Only nodes that already exist are visited, so callers
    ''' expand a parent before looking for a subfolder. Returns Nothing when no node matches.
    ''' </summary>
    Friend Function NodeFor(form As MainForm, predicate As Func(Of FolderTreeNode, Boolean)) As TreeNode
        Dim pending As New Queue(Of TreeNode)(form.treFolders.Nodes.Cast(Of TreeNode)())
        While pending.Count > 0
            Dim node = pending.Dequeue()
            Dim data = TryCast(node.Tag, FolderTreeNode)
            If data IsNot Nothing AndAlso predicate(data) Then Return node
            For Each child As TreeNode In node.Nodes
                pending.Enqueue(child)
            Next
        End While
        Return Nothing
    End Function

    Friend Function NodeFor(form As MainForm, folderPath As String) As TreeNode
        ' Case is ignored, but the path must otherwise be written the same way as FullPath; an
        ' extra trailing separator, for example, finds nothing.
        Return NodeFor(form, Function(d) String.Equals(d.FullPath, folderPath, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>Focuses the tree node of a folder (or the ★ node for Nothing) and waits for the view.</summary>
    Friend Sub ShowFolder(form As MainForm, folderPath As String)
        ' Nothing selects the favourites node by its kind rather than by a path.
        Dim node = If(folderPath Is Nothing, NodeFor(form, Function(d) d.NodeKind = FolderNodeKind.Favorites), NodeFor(form, folderPath))
        ' Fails here with a clear assertion instead of a null reference later, for example when
        ' the parent node was never expanded.
        Assert.NotNull(node)
        form.treFolders.SelectedNode = node
        ' Waits for the loaded status and for every shown item's thumbnail, so later checks of
        ' tiles or the thumbnail cache cannot run ahead of loading. An empty view passes as soon
        ' as the status is set, because All is True on no items.
        Ui.WaitFor(Function() IsLoaded(form) AndAlso Displayed(form).All(Function(i) i.IsThumbnailLoaded), what:="the folder view")
        Ui.Pump(100)
    End Sub

    ''' <summary>The assets the view shows, in order.</summary>
    Friend Function Displayed(form As MainForm) As IEnumerable(Of AssetItem)
        ' DirectCast throws if the grid is bound to anything other than a sequence of AssetItem.
        ' The items come in the order of the bound source.
        Return DirectCast(form.grdAssets.DataSource, IEnumerable(Of AssetItem))
    End Function

    Friend Function Shown(form As MainForm) As String()
        ' An array, so tests can compare the names directly with Assert.Equal or SequenceEqual.
        Return Displayed(form).Select(Function(i) i.FileName).ToArray()
    End Function

    Friend Sub Key(target As Control, keyData As Keys)
        ' Calls the protected OnKeyDown by reflection, so the control's key handling runs without
        ' real keyboard focus. Modifiers go into keyData, e.g. Keys.Control Or Keys.Z.
        Dim onKeyDown = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        onKeyDown.Invoke(target, {New KeyEventArgs(keyData)})
    End Sub

    Private Sub Mouse(target As Control, methodName As String, e As MouseEventArgs)
        ' methodName must name a non-public instance method of Control that takes a single mouse
        ' argument, such as OnMouseDown.
        GetType(Control).GetMethod(methodName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    ''' <summary>A left click on the tile of a row.</summary>
    Friend Sub ClickTile(form As MainForm, rowHandle As Integer)
        Dim grid = form.grdAssets
        ' Scans the grid's client area on an 8-pixel lattice and asks the view which row each
        ' point hits. It clicks at the first point inside the wanted row's tile, so a tile
        ' narrower than 8 pixels could be missed.
        For y = 0 To grid.ClientSize.Height - 1 Step 8
            For x = 0 To grid.ClientSize.Width - 1 Step 8
                Dim hit = form.wevAssets.CalcHitInfo(New Point(x, y))
                If hit.InItem AndAlso hit.RowHandle = rowHandle Then
                    ' The same arguments, a left button with one click, are used for both down and
                    ' up, which reads as a plain click at one point.
                    Dim args As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
                    Mouse(grid, "OnMouseDown", args)
                    Mouse(grid, "OnMouseUp", args)
                    ' Gives the form time to process the focus change before the caller inspects
                    ' the inspector or the preview.
                    Ui.Pump(100)
                    Return
                End If
            Next
        Next
        ' Reached when no lattice point fell in the row's tile, for example when the handle does
        ' not exist or the tile is scrolled out of view.
        Throw New InvalidOperationException("no tile for row " & rowHandle)
    End Sub

    ''' <summary>Drops files on a control as the shell does, with the given key state (4 Shift, 8 Ctrl).</summary>
    Friend Sub DropOn(target As Control, data As IDataObject, keyState As Integer, Optional clientPoint As Point = Nothing)
        ' The default clientPoint is (0,0), the control's top-left corner. DragEventArgs expects
        ' screen coordinates, so the point is converted.
        Dim screen = target.PointToScreen(clientPoint)
        ' Copy and Move are offered and the current effect starts as None. The form reads the key
        ' state to choose between copying and moving.
        Dim e As New DragEventArgs(data, keyState, screen.X, screen.Y, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.None)
        ' A single DragEventArgs passes through all three handlers, so an Effect set during enter
        ' or over is still there at drop.
        Dim invoke = Sub(name As String) GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
        ' Enter, over, drop is the shell's order; a drop handler that relies on state set during
        ' DragOver needs the earlier calls.
        invoke("OnDragEnter")
        invoke("OnDragOver")
        invoke("OnDragDrop")
    End Sub

    Friend Function FileDrop(ParamArray paths As String()) As DataObject
        Dim data As New DataObject()
        ' Stores a String array under FileDrop, the shape the shell provides for dropped files.
        data.SetData(DataFormats.FileDrop, paths)
        Return data
    End Function

    ''' <summary>Chooses a folder in the open folder dialog, walking down its tree from My Computer, and presses OK.</summary>
    Friend Sub ChooseFolder(dialog As Form, folderPath As String)
        ' Takes the first TreeView found anywhere among the dialog's controls.
        Dim tree = Ui.AllControls(dialog).OfType(Of TreeView)().First()
        ' The trailing '/' is trimmed so the target compares equal to node paths written without
        ' one.
        Assert.True(SelectFolderNode(tree, tree.Nodes, folderPath.TrimEnd("/"c)), "folder not found in the dialog: " & folderPath)
        Ui.Press(dialog, "OK")
    End Sub

    ''' <summary>
    ''' Depth-first search that expands nodes only as needed. RealPath is read by reflection, and
    ''' nodes that lack the property or hold Nothing are skipped.
    ''' </summary>
    Private Function SelectFolderNode(tree As TreeView, nodes As TreeNodeCollection, target As String) As Boolean
        ' Walks a copy of the node list, so expanding nodes during the loop does not disturb the
        ' enumeration.
        For Each node In nodes.Cast(Of TreeNode)().ToList()
            Dim realPath = CStr(node.GetType().GetProperty("RealPath")?.GetValue(node))
            If realPath Is Nothing Then Continue For
            If realPath = target Then
                tree.SelectedNode = node
                Return True
            End If
            ' A node is on the way when its path starts with '/' and either is the root "/" or is
            ' followed in the target by a separator. For target "/tmp/x/y", "/tmp/x" qualifies but
            ' "/tmp/xy" does not.
            Dim onTheWay = realPath.StartsWith("/", StringComparison.Ordinal) AndAlso (realPath = "/" OrElse target.StartsWith(realPath.TrimEnd("/"c) & "/", StringComparison.Ordinal))
            ' Top-level nodes and "MyComputer:" nodes are also expanded, because the real folders
            ' sit beneath them; every other node that is not on the way is left collapsed.
            If onTheWay OrElse node.Level = 0 OrElse realPath.StartsWith("MyComputer:", StringComparison.Ordinal) Then
                node.Expand()
                If SelectFolderNode(tree, node.Nodes, target) Then Return True
            End If
        Next
        ' False when neither this collection nor anything below it holds the target.
        Return False
    End Function

    ''' <summary>Types text into the open input box and presses OK.</summary>
    Friend Sub TypeAndOk(dialog As Form, text As String)
        ' Fills the first TextBox in the dialog, so the input box must be the modal that is
        ' showing.
        Ui.AllControls(dialog).OfType(Of TextBox)().First().Text = text
        Ui.Press(dialog, "OK")
    End Sub
End Module

Friend Module DialogDriver
    ''' <summary>Types a full path into the open-file dialog's name box and presses Open.</summary>
    Friend Sub OpenFile(dialog As Form, filePath As String)
        ' Chooses the first editable drop-down whose type is exactly ComboBox, skipping
        ' subclasses, and writes the whole path into it.
        Ui.AllControls(dialog).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = filePath
        Ui.Press(dialog, "Open")
    End Sub

    Friend Function Named(Of T As Control)(form As Form, name As String) As T
        ' Exact, case-sensitive name match; First throws if no control of type T has that name.
        Return Ui.AllControls(form).OfType(Of T)().First(Function(c) c.Name = name)
    End Function

    ''' <summary>The point in the middle of a tree node.</summary>
    Friend Function Middle(node As TreeNode) As Point
        ' Integer division rounds down, so Bounds (10, 20, 41, 17) gives (30, 28). DropOn uses
        ' this as the client point over a tree node.
        Return New Point(node.Bounds.Left + node.Bounds.Width \ 2, node.Bounds.Top + node.Bounds.Height \ 2)
    End Function
End Module
