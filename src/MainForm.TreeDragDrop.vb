' Handles drops onto the folder tree by moving a dragged tree folder under the hit folder, or by
' importing internal asset paths or external files into it. A folder move goes through the
' transfer service, then rebuilds the tree and refreshes the view. A path drop is passed to
' ImportPathsIntoDirectoryAsync with a copy or move mode chosen from the modifier keys. Only nodes
' tagged as physical folders accept drops.
Option Strict On
Option Explicit On

Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList
Imports WebAssetVault.Models

Partial Public Class MainForm

    Private Async Sub treFolders_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles treFolders.DragDrop
        ' e.X and e.Y are screen coordinates, so they are converted to tree-client coordinates
        ' before hit-testing.
        Dim dropPoint As Point = treFolders.PointToClient(New Point(e.X, e.Y))
        Dim hit As TreeListHitInfo = treFolders.CalcHitInfo(dropPoint)
        If hit.Node Is Nothing Then Return

        Dim targetFolder As FolderTreeNode = TryCast(hit.Node.Tag, FolderTreeNode)
        If targetFolder Is Nothing OrElse Not targetFolder.IsPhysicalFolder Then Return

        If e.Data.GetDataPresent(InternalTreeFolderFormat) Then
            Dim folderPath As String = TryCast(e.Data.GetData(InternalTreeFolderFormat), String)
            If String.IsNullOrWhiteSpace(folderPath) Then Return

            ' The busy check comes after the payload check, so an empty folder path returns
            ' without showing the message.
            If _isOperationBusy Then
                ShowOperationBusyMessage()
                Return
            End If

            Try
                Dim movedFolderPath As String = _transferService.MoveFolder(folderPath, targetFolder.FullPath, _storage)
                RebuildFolderTree(movedFolderPath)
                SetStatusText("フォルダを移動しました: " & Path.GetFileName(movedFolderPath))
                Await RefreshCurrentViewAsync(False)
            Catch ex As Exception
                XtraMessageBox.Show(Me, "フォルダの移動に失敗しました。" & Environment.NewLine & ex.Message,
                                    "移動エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Return
        End If

        Dim droppedPaths As String() = Nothing
        Dim dropMode As DropTransferMode = GetCurrentDropTransferMode()

        If e.Data.GetDataPresent(InternalAssetPathsFormat) Then
            ' This is set once the internal format is present, even if the path array later proves
            ' empty.
            _internalAssetDropHandled = True
            droppedPaths = TryCast(e.Data.GetData(InternalAssetPathsFormat), String())

            ' KeyState bit 8 is Ctrl and bit 4 is Shift, and Ctrl is tested first, so holding both
            ' copies.
            Dim isCopyDrag = (e.KeyState And 8) = 8
            Dim isMoveDrag = (e.KeyState And 4) = 4

            If isCopyDrag Then
                dropMode = DropTransferMode.Copy
            ElseIf isMoveDrag Then
                dropMode = DropTransferMode.Move
            Else
                dropMode = GetCurrentDragOutTransferMode()
            End If
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            droppedPaths = TryCast(e.Data.GetData(DataFormats.FileDrop), String())

            ' Here Shift is tested first, so holding both moves, and with neither the mode from
            ' GetCurrentDropTransferMode stays.
            If (e.KeyState And 4) = 4 Then
                dropMode = DropTransferMode.Move
            ElseIf (e.KeyState And 8) = 8 Then
                dropMode = DropTransferMode.Copy
            End If
        End If

        If droppedPaths Is Nothing OrElse droppedPaths.Length <= 0 Then Return

        Await ImportPathsIntoDirectoryAsync(droppedPaths, targetFolder.FullPath, dropMode)
    End Sub

End Class
