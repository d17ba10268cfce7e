' Imports image files and folder trees into a library folder by copying or moving them, and
' creates, renames, moves and recycles folders, keeping LibraryStorageService metadata and the
' thumbnail cache in step with the disk. ImportDroppedPathsAsync first walks the dropped paths to
' build a queue of (source file, destination folder) pairs, then transfers the queue item by item,
' reporting progress and gathering results in a FileTransferSummary. Shared helpers choose
' collision-free names, test whether one path lies inside another, and detect reparse points so
' recursive walks and cross-drive moves stop at junctions and links. Folder operations touch
' stored metadata only after the file system call has returned without throwing.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports WebAssetVault.Models

Namespace Services

''' <summary>
''' 取り込み結果（ドロップ・選択ダイアログ共通）。
''' </summary>
Public Class FileTransferSummary
    ''' <summary>
    ''' Destination paths of files actually copied or moved, in queue order, not the source paths.
    ''' </summary>
    Public Property TransferredPaths As New List(Of String)
    ''' <summary>
    ''' Counts dropped files that are not supported images plus, in Move mode, images already
    ''' sitting in their destination folder; non-image files found inside dropped folders are not
    ''' counted.
    ''' </summary>
    Public Property SkippedCount As Integer
    ''' <summary>
    ''' Holds "name: error" lines for failed transfers and one line per dropped folder rejected
    ''' because the target lies inside it.
    ''' </summary>
    Public Property FailedMessages As New List(Of String)
    ''' <summary>
    ''' Set only when cancellation is seen during the transfer phase; cancellation during the scan
    ''' instead ends the task as canceled.
    ''' </summary>
    Public Property WasCanceled As Boolean
End Class

''' <summary>
''' 画像ファイル・フォルダの取り込み、フォルダ作成／移動／削除などのファイル操作を担う。
''' 実行場所（MainForm / DropImportForm など）には依存しない。
''' </summary>
Public Class FileTransferService

    ''' <summary>
    ''' Argument checks and the cleanup of the path list run on the caller's thread, so a blank
    ''' target throws directly instead of faulting the returned task; all disk work runs inside
    ''' Task.Run.
    ''' </summary>
    Public Function ImportDroppedPathsAsync(droppedPaths As IEnumerable(Of String),
                                            targetDirectory As String,
                                            transferMode As DropTransferMode,
                                            storage As LibraryStorageService,
                                            thumbnailService As IThumbnailService,
                                            progress As IProgress(Of OperationProgressInfo),
                                            cancellationToken As CancellationToken) As Task(Of FileTransferSummary)
        If String.IsNullOrWhiteSpace(targetDirectory) Then
            Throw New ArgumentException("取り込み先フォルダが指定されていません。", NameOf(targetDirectory))
        End If

        ' A null list is treated as empty, blank entries are dropped, and duplicates differing
        ' only in letter case are queued once.
        Dim roots = If(droppedPaths, Enumerable.Empty(Of String)()).Where(Function(p) Not String.IsNullOrWhiteSpace(p)).
            Distinct(StringComparer.OrdinalIgnoreCase).ToList()

        ' Passing the token to Task.Run means a token already canceled before the work starts
        ' yields a canceled task with no summary.
        Return Task.Run(Function()
                            Dim summary As New FileTransferSummary()
                            If roots.Count = 0 Then Return summary

                            ' Created even when every entry is later skipped, so the target exists
                            ' whenever at least one path was dropped.
                            Directory.CreateDirectory(targetDirectory)
                            Dim normalizedTarget = LibraryStorageService.NormalizePathKey(targetDirectory)
                            ' Each tuple pairs a source file with the folder it must land in; a
                            ' dropped folder "C:\pics" imported into "D:\lib" sends
                            ' "C:\pics\a\x.png" to "D:\lib\pics\a".
                            Dim queue As New List(Of Tuple(Of String, String))()
                            ' Dropped source folders to prune after a move; only filled in Move
                            ' mode.
                            Dim emptyDirCandidates As New List(Of String)()

                            For Each root In roots
                                cancellationToken.ThrowIfCancellationRequested()
                                If File.Exists(root) Then
                                    If AssetScannerService.IsSupportedImageFile(root) Then
                                        queue.Add(Tuple.Create(root, targetDirectory))
                                    Else
                                        summary.SkippedCount += 1
                                    End If
                                ElseIf Directory.Exists(root) Then
                                    Dim normalizedRoot = LibraryStorageService.NormalizePathKey(root)
                                    ' Rejects a folder when the target is that folder or lies
                                    ' below it, e.g. dropping "D:\lib" while importing into
                                    ' "D:\lib\new", which would otherwise rescan its own output.
                                    If FileTransferService.IsSameOrDescendantPath(normalizedRoot, normalizedTarget) Then
                                        summary.FailedMessages.Add("親フォルダを自身の配下へ取り込むことはできません: " & root)
                                        Continue For
                                    End If
                                    ' The dropped folder keeps its own name under the target; if
                                    ' that folder already exists there, files merge into it and
                                    ' clashing names get numbered.
                                    Dim baseName = Path.GetFileName(normalizedRoot)
                                    Dim destRoot = Path.Combine(targetDirectory, baseName)
                                    CollectFolderImages(root, destRoot, queue, cancellationToken)
                                    If transferMode = DropTransferMode.Move Then
                                        emptyDirCandidates.Add(root)
                                    End If
                                End If
                            Next
                            ' Picks up a cancellation that the last folder's scan swallowed.
                            cancellationToken.ThrowIfCancellationRequested()

                            ' ─────────────────────────────────────────────────────────────────
                            ' 取り込み（D&D / ファイル・フォルダ選択）
                            '   ・コピー: 元のフォルダ・ファイルは残る。コピー先に新規作成。
                            '   ・移動  : 元のフォルダ・ファイルも消える方向の整合を取る。
                            '     移動元と移動先が同じフォルダの画像はスキップする。
                            '     取り込み後に、元のフォルダ配下の空の（ファイルもサブフォルダも
                            '     持たない）フォルダのみ削除する。画像が残り続けるフォルダは削除しない。
                            ' ─────────────────────────────────────────────────────────────────
                            Dim total = queue.Count
                            Dim completed As Integer = 0
                            Dim movedRenames As New List(Of RenamePair)()

                            For Each item In queue
                                ' Checked before each item, so the summary reflects only the files
                                ' handled so far; already transferred files are not rolled back.
                                If cancellationToken.IsCancellationRequested Then
                                    summary.WasCanceled = True
                                    Exit For
                                End If

                                Dim sourcePath = item.Item1
                                Dim destDir = item.Item2
                                Dim fileName = Path.GetFileName(sourcePath)

                                Try
                                    Directory.CreateDirectory(destDir)
                                    ' Both sides go through NormalizePathKey so a file whose
                                    ' folder is the destination compares equal despite spelling
                                    ' differences in the path text.
                                    Dim sourceDir = LibraryStorageService.NormalizePathKey(Path.GetDirectoryName(sourcePath))
                                    Dim destKey = LibraryStorageService.NormalizePathKey(destDir)
                                    If transferMode = DropTransferMode.Move AndAlso
                                        String.Equals(sourceDir, destKey, StringComparison.OrdinalIgnoreCase) Then
                                        summary.SkippedCount += 1
                                        ' The Finally block still runs on Continue For, so skipped
                                        ' items also advance the progress count.
                                        Continue For
                                    End If

                                    ' Never overwrites: if "x.png" is taken the file lands as "x
                                    ' (1).png", and the chosen path is what goes into
                                    ' TransferredPaths.
                                    Dim destPath = FileTransferService.EnsureUniqueFilePath(destDir, fileName)

                                    If transferMode = DropTransferMode.Move Then
                                        ' Old and new paths are recorded so metadata can be
                                        ' relocated in one batch after the loop, and the stale
                                        ' thumbnail for the old path is dropped.
                                        File.Move(sourcePath, destPath)
                                        movedRenames.Add(New RenamePair() With {
                                                  .OldPath = sourcePath,
                                                  .NewPath = destPath
                                              })
                                        If thumbnailService IsNot Nothing Then
                                            thumbnailService.InvalidateFile(sourcePath)
                                        End If
                                    Else
                                        ' If something creates a file at the chosen name between
                                        ' the uniqueness check and this call, the copy throws and
                                        ' the item ends up in FailedMessages.
                                        File.Copy(sourcePath, destPath, overwrite:=False)
                                    End If

                                    summary.TransferredPaths.Add(destPath)
                                Catch ex As Exception
                                    summary.FailedMessages.Add(String.Format(CultureInfo.InvariantCulture,
                                                                             "{0}: {1}", fileName, ex.Message))
                                Finally
                                    ' Progress is reported for every queued item, successful or
                                    ' not, so CompletedCount reaches TotalCount unless the loop is
                                    ' canceled.
                                    completed += 1
                                    If progress IsNot Nothing Then
                                        Dim statusText = If(transferMode = DropTransferMode.Move, "移動中", "コピー中")
                                        progress.Report(New OperationProgressInfo() With {
                                                          .CompletedCount = completed,
                                                          .TotalCount = total,
                                                          .CurrentItemName = fileName,
                                                          .Message = String.Format(CultureInfo.InvariantCulture,
                                                                                   "{0}: {1} ({2}/{3})",
                                                                                   statusText, fileName, completed, total)
                                                      })
                                    End If
                                End Try
                            Next

                            ' Runs even after cancellation so files that were already moved keep
                            ' their metadata under the new paths.
                            If movedRenames.Count > 0 AndAlso storage IsNot Nothing Then
                                storage.RelocateFilesMetadata(movedRenames)
                            End If

                            ' Empty-folder pruning is skipped on cancellation, since source
                            ' folders may still hold images waiting to be moved.
                            If transferMode = DropTransferMode.Move AndAlso Not summary.WasCanceled Then
                                For Each candidate In emptyDirCandidates
                                    TryDeleteEmptyDirectoryRecursive(candidate)
                                Next
                            End If

                            Return summary
                        End Function, cancellationToken)
    End Function

    ''' <summary>
    ''' Returns the full path of the new folder; the name is validated and trimmed before use, and
    ''' an existing file or folder with that name is an error rather than a merge.
    ''' </summary>
    Public Function CreateSubFolder(parentDirectory As String, folderName As String) As String
        ValidateFolderName(folderName)
        If String.IsNullOrWhiteSpace(parentDirectory) OrElse Not Directory.Exists(parentDirectory) Then
            Throw New DirectoryNotFoundException("親フォルダが見つかりません。")
        End If

        Dim newPath = Path.Combine(parentDirectory, folderName.Trim())
        If Directory.Exists(newPath) OrElse File.Exists(newPath) Then
            Throw New IOException("同じ名前のフォルダまたはファイルがすでに存在します。")
        End If

        Directory.CreateDirectory(newPath)
        Return newPath
    End Function

    ''' <summary>
    ''' フォルダをリネームする。呼び出し側でストレージのリロード等を行うこと。
    ''' </summary>
    Public Function RenameFolder(folderPath As String, newFolderName As String, storage As LibraryStorageService) As String
        ValidateFolderName(newFolderName)
        If String.IsNullOrWhiteSpace(folderPath) OrElse Not Directory.Exists(folderPath) Then
            Throw New DirectoryNotFoundException("対象フォルダが見つかりません。")
        End If

        Dim baseName = newFolderName.Trim()
        Dim normalized = LibraryStorageService.NormalizePathKey(folderPath)
        ' The parent is taken from the normalized path; an empty result means the folder is a
        ' drive root, which cannot be renamed.
        Dim parent = Path.GetDirectoryName(normalized)
        If String.IsNullOrWhiteSpace(parent) Then
            Throw New InvalidOperationException("ドライブ直下のルートフォルダはリネームできません。")
        End If

        Dim destPath = Path.Combine(parent, baseName)
        ' An exact ordinal match means nothing changes, so the disk and the metadata are left
        ' untouched.
        If String.Equals(normalized, destPath, StringComparison.Ordinal) Then
            Return normalized
        End If

        ' A rename that only changes letter case points at the same entry on a case-insensitive
        ' file system, so the existence check is skipped for it.
        Dim isCaseOnly = String.Equals(normalized, destPath, StringComparison.OrdinalIgnoreCase)
        If Not isCaseOnly AndAlso (Directory.Exists(destPath) OrElse File.Exists(destPath)) Then
            Throw New IOException("同じ名前のフォルダまたはファイルがすでに存在します。")
        End If

        If isCaseOnly Then
            ' Case-only renames go through a unique temporary name so that two separate moves
            ' actually change the stored casing, e.g. "photos" to a GUID name to "Photos".
            Dim tempPath = Path.Combine(parent, ".__wav_dir_" & Guid.NewGuid().ToString("N"))
            Directory.Move(normalized, tempPath)
            Directory.Move(tempPath, destPath)
        Else
            Directory.Move(normalized, destPath)
        End If

        ' Metadata is updated from the old normalized path to the new one; the caller still has to
        ' reload storage.
        If storage IsNot Nothing Then
            storage.RelocateDirectoryMetadata(normalized, destPath)
            storage.UpdateLibraryFolderPath(normalized, destPath)
        End If

        Return destPath
    End Function

    ''' <summary>
    ''' フォルダを移動する。呼び出し側でストレージのリロード等を行うこと。
    ''' </summary>
    Public Function MoveFolder(sourceFolderPath As String, targetParentDirectory As String, storage As LibraryStorageService) As String
        If String.IsNullOrWhiteSpace(sourceFolderPath) OrElse Not Directory.Exists(sourceFolderPath) Then
            Throw New DirectoryNotFoundException("移動元フォルダが見つかりません。")
        End If
        If String.IsNullOrWhiteSpace(targetParentDirectory) OrElse Not Directory.Exists(targetParentDirectory) Then
            Throw New DirectoryNotFoundException("移動先フォルダが見つかりません。")
        End If

        Dim normalizedSource = LibraryStorageService.NormalizePathKey(sourceFolderPath)
        Dim normalizedTargetParent = LibraryStorageService.NormalizePathKey(targetParentDirectory)

        ' Stops moves into the folder itself or into one of its subfolders, e.g. "D:\lib\a" into
        ' "D:\lib\a\b".
        If IsSameOrDescendantPath(normalizedSource, normalizedTargetParent) Then
            Throw New InvalidOperationException("フォルダを自身または子フォルダの中へ移動することはできません。")
        End If

        Dim baseName = Path.GetFileName(normalizedSource)
        Dim destinationPath = Path.Combine(normalizedTargetParent, baseName)
        ' When the target parent is already the folder's parent, the destination equals the source
        ' and the call returns without touching disk or metadata.
        If String.Equals(normalizedSource, LibraryStorageService.NormalizePathKey(destinationPath), StringComparison.OrdinalIgnoreCase) Then
            Return normalizedSource
        End If
        If Directory.Exists(destinationPath) OrElse File.Exists(destinationPath) Then
            Throw New IOException("移動先に同じ名前のフォルダがすでに存在します: " & baseName)
        End If

        ' Same drive: Directory.Move. Across drives we fall back to a manual copy.
        If String.Equals(Path.GetPathRoot(normalizedSource), Path.GetPathRoot(destinationPath), StringComparison.OrdinalIgnoreCase) Then
            Directory.Move(normalizedSource, destinationPath)
        Else
            ' junction / symlink は別ドライブへ移動できない（移動後に行き先を失うリスクがある）ため
            ' 検出した場合はエラー終了とする。
            If IsReparsePointDirectory(normalizedSource) OrElse ContainsReparsePointDirectory(normalizedSource) Then
                Throw New InvalidOperationException("ジャンクションやシンボリックリンクを含むフォルダは、別のドライブへ移動できません。エクスプローラーで移動してください。")
            End If

            ' The source is deleted only after the whole copy finishes; an exception during the
            ' copy propagates first, leaving the source in place alongside whatever was already
            ' copied.
            CopyDirectoryRecursive(normalizedSource, destinationPath)
            Directory.Delete(normalizedSource, recursive:=True)
        End If

        If storage IsNot Nothing Then
            storage.RelocateDirectoryMetadata(normalizedSource, destinationPath)
            storage.UpdateLibraryFolderPath(normalizedSource, destinationPath)
        End If

        Return destinationPath
    End Function

    ''' <summary>
    ''' A missing file returns quietly without changing metadata; an exception from the delete
    ''' propagates before metadata or thumbnails are touched.
    ''' </summary>
    Public Sub DeleteFileToRecycleBin(filePath As String, storage As LibraryStorageService, thumbnailService As IThumbnailService)
        If String.IsNullOrWhiteSpace(filePath) OrElse Not File.Exists(filePath) Then Return
        FileIO.FileSystem.DeleteFile(filePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        If storage IsNot Nothing Then
            storage.RemoveFileMetadata(filePath)
        End If
        If thumbnailService IsNot Nothing Then
            thumbnailService.InvalidateFile(filePath)
        End If
    End Sub

    ''' <summary>
    ''' Sends the whole folder tree to the recycle bin and then drops the stored metadata under that
    ''' folder path; a missing folder is a no-op.
    ''' </summary>
    Public Sub DeleteFolderToRecycleBin(folderPath As String, storage As LibraryStorageService)
        If String.IsNullOrWhiteSpace(folderPath) OrElse Not Directory.Exists(folderPath) Then Return
        FileIO.FileSystem.DeleteDirectory(folderPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        If storage IsNot Nothing Then
            storage.RemoveDirectoryMetadata(folderPath)
        End If
    End Sub

    ''' <summary>
    ''' Tries the plain name first, then "name (1).ext", "name (2).ext" and so on until neither a
    ''' file nor a folder has that name; e.g. "cat.png" with "cat.png" and "cat (1).png" present
    ''' gives "cat (2).png".
    ''' </summary>
    Public Shared Function EnsureUniqueFilePath(directoryPath As String, fileName As String) As String
        Dim fullPath = Path.Combine(directoryPath, fileName)
        If Not File.Exists(fullPath) AndAlso Not Directory.Exists(fullPath) Then Return fullPath

        Dim nameWithoutExt = Path.GetFileNameWithoutExtension(fileName)
        Dim ext = Path.GetExtension(fileName)
        Dim idx = 1
        Do
            Dim candidate = Path.Combine(directoryPath, String.Format(CultureInfo.InvariantCulture,
                                                                     "{0} ({1}){2}", nameWithoutExt, idx, ext))
            If Not File.Exists(candidate) AndAlso Not Directory.Exists(candidate) Then
                Return candidate
            End If
            idx += 1
        Loop
    End Function

    ''' <summary>
    ''' Both arguments are normalized first, so callers may pass raw or normalized paths.
    ''' </summary>
    Public Shared Function IsSameOrDescendantPath(parentPath As String, candidatePath As String) As Boolean
        Dim parent = LibraryStorageService.NormalizePathKey(parentPath)
        Dim candidate = LibraryStorageService.NormalizePathKey(candidatePath)
        If String.Equals(parent, candidate, StringComparison.OrdinalIgnoreCase) Then Return True
        ' Appending a separator keeps sibling folders that share a prefix apart: "D:\lib" is not
        ' an ancestor of "D:\library".
        Dim prefix = parent & Path.DirectorySeparatorChar
        Return candidate.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Adds the supported images from a folder to the queue, then recurses into its subfolders with
    ''' a destination built by appending each subfolder name, so the tree structure is kept.
    ''' </summary>
    Private Shared Sub CollectFolderImages(sourceDir As String,
                                           targetDir As String,
                                           queue As List(Of Tuple(Of String, String)),
                                           cancellationToken As CancellationToken)
        cancellationToken.ThrowIfCancellationRequested()

        Try
            ' Files of a folder are queued before those of its subfolders, which sets the transfer
            ' and progress order.
            For Each f As String In Directory.EnumerateFiles(sourceDir, "*", SearchOption.TopDirectoryOnly)
                cancellationToken.ThrowIfCancellationRequested()
                If AssetScannerService.IsSupportedImageFile(f) Then
                    queue.Add(Tuple.Create(f, targetDir))
                End If
            Next

            For Each subDir As String In Directory.EnumerateDirectories(sourceDir, "*", SearchOption.TopDirectoryOnly)
                cancellationToken.ThrowIfCancellationRequested()
                ' Reparse-point subfolders are not entered, so a junction pointing back up the
                ' tree cannot cause endless recursion or duplicate imports.
                If FileTransferService.IsReparsePointDirectory(subDir) Then Continue For
                Dim dirName = Path.GetFileName(subDir)
                CollectFolderImages(subDir, Path.Combine(targetDir, dirName), queue, cancellationToken)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Copies every file, not only images, and fails on any name that already exists; MoveFolder
    ''' only calls it for a destination it has checked does not exist.
    ''' </summary>
    Private Shared Sub CopyDirectoryRecursive(sourceDir As String, destDir As String)
        Directory.CreateDirectory(destDir)
        For Each f In Directory.GetFiles(sourceDir)
            Dim destFile As String = Path.Combine(destDir, Path.GetFileName(f))
            File.Copy(f, destFile, overwrite:=False)
        Next
        For Each d In Directory.GetDirectories(sourceDir)
            CopyDirectoryRecursive(d, Path.Combine(destDir, Path.GetFileName(d)))
        Next
    End Sub

    ''' <summary>
    ''' 指定ディレクトリ内のすべてのサブディレクトリを再帰的に確認し、
    ''' ファイルもサブディレクトリも存在しない空ディレクトリなら削除する。
    ''' </summary>
    Private Shared Sub TryDeleteEmptyDirectoryRecursive(dirPath As String)
        ' Any error, such as access denied or a folder still in use, stops work on that branch
        ' silently; the rest of the import result is unaffected.
        Try
            If Not Directory.Exists(dirPath) Then Return
            If FileTransferService.IsReparsePointDirectory(dirPath) Then Return

            ' Children are handled first so a parent whose subfolders all became empty can be
            ' removed in the same pass: "src\a\b" is deleted, then "src\a", then "src".
            For Each subDir In Directory.GetDirectories(dirPath)
                TryDeleteEmptyDirectoryRecursive(subDir)
            Next

            ' Non-recursive delete only removes a folder that is already empty, so folders still
            ' holding any file, including non-images left behind by the import, survive.
            If Directory.GetFiles(dirPath).Length = 0 AndAlso Directory.GetDirectories(dirPath).Length = 0 Then
                Directory.Delete(dirPath, recursive:=False)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' junction / symlink / mount point 等の reparse point であれば True。
    ''' </summary>
    Private Shared Function IsReparsePointDirectory(dirPath As String) As Boolean
        Try
            ' If the attributes cannot be read, the folder is treated as a reparse point, so
            ' callers skip it or refuse the move.
            Return (File.GetAttributes(dirPath) And FileAttributes.ReparsePoint) = FileAttributes.ReparsePoint
        Catch
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Walks the whole subtree depth-first and stops at the first junction or link found; the check
    ''' short-circuits, so a reparse point is never descended into.
    ''' </summary>
    Private Shared Function ContainsReparsePointDirectory(rootDir As String) As Boolean
        For Each d As String In Directory.GetDirectories(rootDir)
            If IsReparsePointDirectory(d) OrElse ContainsReparsePointDirectory(d) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Checks the trimmed name, matching how callers trim it before building the path.
    ''' </summary>
    Private Shared Sub ValidateFolderName(folderName As String)
        If String.IsNullOrWhiteSpace(folderName) Then
            Throw New ArgumentException("フォルダ名を入力してください。")
        End If

        Dim trimmed = folderName.Trim()
        Dim invalidChars = Path.GetInvalidFileNameChars()
        If trimmed.IndexOfAny(invalidChars) >= 0 Then
            Throw New ArgumentException("フォルダ名に使用できない文字（\ / : * ? "" < > | 等）が含まれています。")
        End If

        ' Names ending in a period are rejected, which also covers "." and "..".
        If trimmed.EndsWith(".", StringComparison.Ordinal) OrElse trimmed.Equals("..", StringComparison.Ordinal) Then
            Throw New ArgumentException("フォルダ名の末尾にピリオドは使用できません。")
        End If
    End Sub

End Class

End Namespace
