Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports WebAssetVault.Models

Namespace Services

    ''' <summary>
    ''' 一括リネームのプレビュー計算・実行・取り消し（Undo 履歴はサービスの生存期間だけメモリに保持）。
    ''' </summary>
    Public Class BatchRenameService

        ''' <summary>Windows でファイル名に使えない文字。Linux 上でも同じ規則で判定する。</summary>
        Private Shared ReadOnly InvalidNameChars As Char() = Path.GetInvalidFileNameChars().Concat("\/:*?""<>|".ToCharArray()).Distinct().ToArray()

        ''' <summary>
        ''' Each successful execute pushes one transaction and undo works on the newest, so history
        ''' is last-in first-out.
        ''' </summary>
        Private ReadOnly _undoHistory As New Stack(Of RenameTransaction)()
        ''' <summary>
        ''' Execute and undo touch the stack from thread-pool tasks, so every read and write of
        ''' _undoHistory goes through this lock.
        ''' </summary>
        Private ReadOnly _historyLock As New Object()

        Public ReadOnly Property CanUndo As Boolean
            Get
                SyncLock _historyLock
                    Return _undoHistory.Count > 0
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Returns the newest transaction's description (item count and local time), or an empty
        ''' string when there is nothing to undo.
        ''' </summary>
        Public Function PeekUndoDescription() As String
            SyncLock _historyLock
                Return If(_undoHistory.Count > 0, _undoHistory.Peek().Description, String.Empty)
            End SyncLock
        End Function

        ''' <summary>
        ''' 並び順に従って新しいファイル名を計算し、重複は自動回避（または Error）として状態を付ける。
        ''' </summary>
        Public Function BuildPreview(items As List(Of AssetItem), options As RenameRuleOptions) As List(Of RenamePreviewItem)
            ' Null options fall back to defaults, a null list to an empty one, and null entries
            ' inside the list are dropped.
            Dim opts = If(options, New RenameRuleOptions())
            Dim source = If(items, New List(Of AssetItem)()).Where(Function(x) x IsNot Nothing)
            Dim ordered As List(Of AssetItem)
            Select Case opts.SortOrder
                Case RenameSortOrder.FileNameAsc
                    ' Culture-aware and case-insensitive, e.g. "b.png", "A.png" become "A.png",
                    ' "b.png", and sequence numbers are assigned in this order.
                    ordered = source.OrderBy(Function(x) x.FileName, StringComparer.CurrentCultureIgnoreCase).ToList()
                Case RenameSortOrder.LastWriteTimeAsc
                    ' Files with the same write time are ordered by name so numbering is stable.
                    ordered = source.OrderBy(Function(x) x.LastWriteTimeUtc).ThenBy(Function(x) x.FileName, StringComparer.CurrentCultureIgnoreCase).ToList()
                Case Else
                    ordered = source.ToList()
            End Select

            Dim rows As New List(Of RenamePreviewItem)()
            ' i is the position after sorting and serves as both OrderIndex and the sequence
            ' index, so the first row gets StartNumber.
            For i = 0 To ordered.Count - 1
                Dim item = ordered(i)
                ' Uses the folder of FilePath when the item carries no DirectoryPath.
                Dim directoryPath = If(String.IsNullOrEmpty(item.DirectoryPath), Path.GetDirectoryName(item.FilePath), item.DirectoryPath)
                Dim newName = ComputeNewFileName(item.FileName, opts, i)
                ' The status compares names ordinally, so renaming "A.png" to "a.png" is Ready,
                ' not Unchanged.
                rows.Add(New RenamePreviewItem With {
                    .OrderIndex = i,
                    .OriginalPath = item.FilePath,
                    .DirectoryPath = directoryPath,
                    .OriginalFileName = item.FileName,
                    .NewFileName = newName,
                    .NewPath = Path.Combine(directoryPath, newName),
                    .LastWriteTimeUtc = item.LastWriteTimeUtc,
                    .Status = If(String.Equals(item.FileName, newName, StringComparison.Ordinal), RenameItemStatus.Unchanged, RenameItemStatus.Ready)
                })
            Next

            ' Runs only after every row has a name, because reserving names needs all original and
            ' new paths at once.
            ResolveConflicts(rows, opts.AutoResolveConflicts)
            Return rows
        End Function

        ''' <summary>
        ''' 置換 → 全角英数の半角化 → 空白・アンダースコアのハイフン化 → ハイフン連続の圧縮と前後の除去 → 連番
        ''' → 接頭辞・接尾辞 → 小文字化の順に適用する。拡張子は保持し、小文字化だけは拡張子にも及ぶ。
        ''' </summary>
        Private Shared Function ComputeNewFileName(fileName As String, opts As RenameRuleOptions, index As Integer) As String
            ' The extension is split off first so every step up to the prefix and suffix touches
            ' only the base name; e.g. "My Photo.PNG" keeps ".PNG" until lowercasing.
            Dim ext = Path.GetExtension(fileName)
            Dim name = Path.GetFileNameWithoutExtension(fileName)

            If Not String.IsNullOrEmpty(opts.SearchText) Then
                Dim matchOptions = If(opts.IgnoreCase, RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant, RegexOptions.None)
                ' The search text is escaped so it matches literally, and "$" in the replacement
                ' is doubled so it is not read as a group reference; e.g. searching "a.b" and
                ' replacing with "$1" turns "xa.by" into "x$1y".
                name = Regex.Replace(name, Regex.Escape(opts.SearchText), If(opts.ReplaceText, String.Empty).Replace("$", "$$"), matchOptions)
            End If

            If opts.NormalizeFullWidthAlnum Then name = ToHalfWidthAlnum(name)
            If opts.ReplaceSpaceWithHyphen Then name = Regex.Replace(name, "[\s_]", "-")
            ' Runs after hyphenation, so "my _ file" becomes "my---file" and then "my-file"; the
            ' trim also drops hyphens at either end.
            If opts.CollapseHyphens Then name = Regex.Replace(name, "-{2,}", "-").Trim("-"c)

            If opts.EnableSequence Then
                ' StartNumber plus index times StepNumber, padded to ZeroPadDigits but at least
                ' one digit; e.g. start 1, step 2, padding 3 and index 4 give "009".
                Dim number = (opts.StartNumber + index * opts.StepNumber).ToString("D" & Math.Max(1, opts.ZeroPadDigits).ToString(CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
                Dim separator = If(opts.SequenceSeparator, String.Empty)
                Select Case opts.SequencePosition
                    Case SequencePosition.Prefix
                        name = number & separator & name
                    Case SequencePosition.ReplaceBaseName
                        ' The processed base name is discarded entirely here, so the separator is
                        ' not used.
                        name = number
                    Case Else
                        name = name & separator & number
                End Select
            End If

            ' The prefix and suffix wrap the name including any sequence number, and the extension
            ' goes last.
            Dim result = If(opts.Prefix, String.Empty) & name & If(opts.Suffix, String.Empty) & ext
            ' Invariant lowercasing also covers the extension, e.g. "Logo.PNG" becomes "logo.png".
            If opts.ToLowerCase Then result = result.ToLowerInvariant()
            Return result
        End Function

        Private Shared Function ToHalfWidthAlnum(value As String) As String
            Dim sb As New StringBuilder(value.Length)
            For Each c In value
                ' Only full-width digits and Latin letters are converted; other full-width
                ' characters such as punctuation stay as they are.
                If (c >= "０"c AndAlso c <= "９"c) OrElse (c >= "Ａ"c AndAlso c <= "Ｚ"c) OrElse (c >= "ａ"c AndAlso c <= "ｚ"c) Then
                    ' These full-width forms lie exactly 0xFEE0 above their ASCII counterparts,
                    ' e.g. U+FF21 'Ａ' minus 0xFEE0 gives U+0041 'A'.
                    sb.Append(ChrW(AscW(c) - &HFEE0))
                Else
                    sb.Append(c)
                End If
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' 変更しない行の名前と、対象外の既存ファイルの名前を先に確保し、変更行を順に割り当てる。
        ''' 衝突した行は「名前-1」「名前-2」…で回避するか、自動回避しない場合は Error にする。
        ''' </summary>
        Private Shared Sub ResolveConflicts(rows As List(Of RenamePreviewItem), autoResolve As Boolean)
            ' Current paths of every row in the batch, so the files being renamed do not block
            ' names: they will be moved away.
            Dim batchPaths As New HashSet(Of String)(rows.Select(Function(r) LibraryStorageService.NormalizePathKey(r.OriginalPath)), StringComparer.OrdinalIgnoreCase)
            Dim taken As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

            For Each directoryPath In rows.Select(Function(r) r.DirectoryPath).Distinct(StringComparer.OrdinalIgnoreCase)
                ' Missing folders are skipped; every entry in an existing folder that is not part
                ' of the batch counts as taken.
                If Not Directory.Exists(directoryPath) Then Continue For
                ' Subfolders are listed as well, so a folder's name also blocks a new file name.
                For Each entry In Directory.EnumerateFileSystemEntries(directoryPath)
                    Dim key = LibraryStorageService.NormalizePathKey(entry)
                    If Not batchPaths.Contains(key) Then taken.Add(key)
                Next
            Next
            ' Unchanged rows keep their name, so it is reserved before any Ready row is assigned.
            For Each row In rows.Where(Function(r) r.Status = RenameItemStatus.Unchanged)
                taken.Add(LibraryStorageService.NormalizePathKey(row.OriginalPath))
            Next

            ' Ready rows are handled in preview order, so an earlier row wins a contested name and
            ' later duplicates are numbered or marked as errors.
            For Each row In rows.Where(Function(r) r.Status = RenameItemStatus.Ready)
                Dim baseName = Path.GetFileNameWithoutExtension(row.NewFileName)
                ' For example, when the search-and-replace removes the whole base name, the result
                ' would be only an extension such as ".png".
                If String.IsNullOrWhiteSpace(baseName) Then
                    row.Status = RenameItemStatus.Error
                    row.Message = "新しいファイル名が空になります。"
                    Continue For
                End If
                ' Checked against the Windows set on every platform, so the result is a valid
                ' Windows name.
                If row.NewFileName.IndexOfAny(InvalidNameChars) >= 0 Then
                    row.Status = RenameItemStatus.Error
                    row.Message = "ファイル名に使用できない文字が含まれています。"
                    Continue For
                End If

                ' Keys are normalized and compared with OrdinalIgnoreCase, so "Logo.png" and
                ' "logo.PNG" collide.
                If taken.Contains(LibraryStorageService.NormalizePathKey(row.NewPath)) Then
                    If Not autoResolve Then
                        row.Status = RenameItemStatus.Error
                        row.Message = "同じ名前のファイルと重複します。"
                        Continue For
                    End If
                    Dim ext = Path.GetExtension(row.NewFileName)
                    Dim suffix = 1
                    ' Tries "name-1", "name-2" and so on until one is free; e.g. if "icon.png" and
                    ' "icon-1.png" are taken, the row becomes "icon-2.png".
                    Do
                        row.NewFileName = String.Format(CultureInfo.InvariantCulture, "{0}-{1}{2}", baseName, suffix, ext)
                        row.NewPath = Path.Combine(row.DirectoryPath, row.NewFileName)
                        suffix += 1
                    Loop While taken.Contains(LibraryStorageService.NormalizePathKey(row.NewPath))
                    row.Status = RenameItemStatus.AutoResolvedConflict
                    row.Message = "重複のため番号を付けました。"
                End If
                ' Reserving the final name stops later rows in the same batch from taking it.
                taken.Add(LibraryStorageService.NormalizePathKey(row.NewPath))
            Next
        End Sub

        ''' <summary>
        ''' 変更行をディスク上でリネームし、成功したら取り消し履歴へ積む。失敗・キャンセル時は元に戻す。
        ''' </summary>
        Public Function ExecuteRenameAsync(previewItems As List(Of RenamePreviewItem),
                                           storage As LibraryStorageService,
                                           thumbnailService As IThumbnailService,
                                           progress As IProgress(Of OperationProgressInfo),
                                           cancellationToken As CancellationToken) As Task(Of RenameExecutionResult)
            Dim rows = If(previewItems, New List(Of RenamePreviewItem)())
            ' Pairs are taken only from rows with IsChanged set that are not in Error, and the
            ' paths are captured before the task starts.
            Dim pairs = rows.Where(Function(r) r.IsChanged AndAlso r.Status <> RenameItemStatus.Error).
                Select(Function(r) New RenamePair With {.OldPath = r.OriginalPath, .NewPath = r.NewPath}).ToList()
            Return Task.Run(Function()
                                Dim result = MovePairs(pairs, storage, thumbnailService, progress, cancellationToken, "リネーム中")
                                ' Every row that was not renamed counts as skipped, so after a
                                ' failure or rollback all rows are counted as skipped.
                                result.SkippedCount = rows.Count - result.RenamedCount
                                ' Only a successful run that moved at least one file becomes an
                                ' undo entry.
                                If result.Success AndAlso pairs.Count > 0 Then
                                    result.Transaction = New RenameTransaction With {
                                        .Description = String.Format(CultureInfo.InvariantCulture, "{0}件 {1:HH:mm:ss}", pairs.Count, Date.Now),
                                        .Pairs = pairs
                                    }
                                    SyncLock _historyLock
                                        _undoHistory.Push(result.Transaction)
                                    End SyncLock
                                End If
                                Return result
                            End Function)
        End Function

        ''' <summary>
        ''' 直前の取り消し履歴のリネームを逆向きに実行し、成功したら履歴から外す。
        ''' </summary>
        Public Function UndoLastAsync(storage As LibraryStorageService,
                                      thumbnailService As IThumbnailService,
                                      progress As IProgress(Of OperationProgressInfo),
                                      cancellationToken As CancellationToken) As Task(Of RenameExecutionResult)
            Return Task.Run(Function()
                                Dim transaction As RenameTransaction
                                SyncLock _historyLock
                                    If _undoHistory.Count = 0 Then
                                        Return New RenameExecutionResult With {.ErrorMessage = "元に戻せる一括リネーム履歴はありません。"}
                                    End If
                                    ' Peek rather than Pop, so a failed or canceled undo leaves
                                    ' the transaction in history and it can be tried again.
                                    transaction = _undoHistory.Peek()
                                End SyncLock

                                ' Each pair is swapped, and MovePairs again goes through temporary
                                ' names, so chains such as a→b, b→c reverse correctly.
                                Dim reversed = transaction.Pairs.Select(Function(p) New RenamePair With {.OldPath = p.NewPath, .NewPath = p.OldPath}).ToList()
                                Dim result = MovePairs(reversed, storage, thumbnailService, progress, cancellationToken, "復元中")
                                If result.Success Then
                                    result.Transaction = transaction
                                    SyncLock _historyLock
                                        ' Pops only if the same transaction is still on top,
                                        ' because another execute may have pushed a newer one
                                        ' meanwhile.
                                        If _undoHistory.Count > 0 AndAlso _undoHistory.Peek() Is transaction Then _undoHistory.Pop()
                                    End SyncLock
                                End If
                                Return result
                            End Function)
        End Function

        ''' <summary>
        ''' いったん全件を一時名へ移してから最終名へ移すので、入れ替えや連鎖するリネームも成立する。
        ''' 途中で失敗・キャンセルされたら、済んだ移動を逆順に戻す（ロールバック）。
        ''' </summary>
        Private Shared Function MovePairs(pairs As List(Of RenamePair),
                                          storage As LibraryStorageService,
                                          thumbnailService As IThumbnailService,
                                          progress As IProgress(Of OperationProgressInfo),
                                          cancellationToken As CancellationToken,
                                          verb As String) As RenameExecutionResult
            ' Records every finished move, both to the temporary name and to the final name, so
            ' rollback can reverse them newest first.
            Dim done As New Stack(Of Tuple(Of String, String))()
            ' Each temporary name sits in the source file's own folder and uses a random GUID plus
            ' the original extension, so every move stays a rename inside that folder.
            Dim temps = pairs.Select(Function(p) Path.Combine(Path.GetDirectoryName(p.OldPath), ".__wav_ren_" & Guid.NewGuid().ToString("N") & Path.GetExtension(p.OldPath))).ToList()
            ' Each pair is moved twice, so progress counts up to twice the pair count; e.g. 3
            ' pairs report 1 through 6.
            Dim total = pairs.Count * 2
            Try
                ' Phase one frees every old name first, so a swap such as a→b together with b→a
                ' succeeds.
                For i = 0 To pairs.Count - 1
                    cancellationToken.ThrowIfCancellationRequested()
                    MoveAndRecord(pairs(i).OldPath, temps(i), done)
                    Report(progress, done.Count, total, pairs(i).OldPath, verb)
                Next
                For i = 0 To pairs.Count - 1
                    cancellationToken.ThrowIfCancellationRequested()
                    ' Runs after all old names are freed, so only a file outside the batch, or one
                    ' created since the preview, triggers this; the exception leads to rollback.
                    If File.Exists(pairs(i).NewPath) OrElse Directory.Exists(pairs(i).NewPath) Then
                        Throw New IOException("同じ名前のファイルがすでに存在します: " & Path.GetFileName(pairs(i).NewPath))
                    End If
                    MoveAndRecord(temps(i), pairs(i).NewPath, done)
                    Report(progress, done.Count, total, pairs(i).NewPath, verb)
                Next
            Catch ex As Exception
                ' Runs for any exception, including cancellation; rollback failures are added to
                ' the message, not thrown.
                Dim rollbackError = RollBack(done)
                Dim canceled = TypeOf ex Is OperationCanceledException
                Dim message = If(canceled,
                                 "キャンセルされたため、実行済みのリネームを元に戻しました（ロールバック）。",
                                 "リネームに失敗したため、実行済みのリネームを元に戻しました（ロールバック）。詳細: " & ex.Message)
                If rollbackError IsNot Nothing Then message &= Environment.NewLine & "ロールバックの一部に失敗しました: " & rollbackError
                Return New RenameExecutionResult With {.Success = False, .WasCanceled = canceled, .ErrorMessage = message}
            End Try

            ' Metadata and thumbnails are updated only after every move succeeded, so a
            ' rolled-back run leaves them untouched.
            If storage IsNot Nothing Then storage.RelocateFilesMetadata(pairs)
            If thumbnailService IsNot Nothing Then
                For Each pair In pairs
                    ' Both paths are invalidated because, in a swap or chain, the new path
                    ' previously belonged to another file.
                    thumbnailService.InvalidateFile(pair.OldPath)
                    thumbnailService.InvalidateFile(pair.NewPath)
                Next
            End If
            Return New RenameExecutionResult With {.Success = True, .RenamedCount = pairs.Count}
        End Function

        Private Shared Sub MoveAndRecord(sourcePath As String, destPath As String, done As Stack(Of Tuple(Of String, String)))
            ' Recorded only after File.Move returns, so a move that threw is not part of the
            ' rollback.
            File.Move(sourcePath, destPath)
            done.Push(Tuple.Create(sourcePath, destPath))
        End Sub

        ''' <summary>済んだ移動を新しい順に戻す。戻せなかったものがあればその説明を返す。</summary>
        Private Shared Function RollBack(done As Stack(Of Tuple(Of String, String))) As String
            Dim failures As New List(Of String)()
            ' Keeps going after a failed restore so that as many files as possible return to their
            ' original names.
            While done.Count > 0
                Dim moved = done.Pop()
                Try
                    File.Move(moved.Item2, moved.Item1)
                Catch ex As Exception
                    failures.Add(Path.GetFileName(moved.Item1) & ": " & ex.Message)
                End Try
            End While
            ' Nothing means every move was reversed; MovePairs adds a note to its message only
            ' when this is not Nothing.
            Return If(failures.Count = 0, Nothing, String.Join(Environment.NewLine, failures))
        End Function

        Private Shared Sub Report(progress As IProgress(Of OperationProgressInfo), completed As Integer, total As Integer, filePath As String, verb As String)
            ' Progress reporting is optional; a Nothing reporter skips it.
            If progress Is Nothing Then Return
            Dim name = Path.GetFileName(filePath)
            progress.Report(New OperationProgressInfo With {
                .CompletedCount = completed,
                .TotalCount = total,
                .CurrentItemName = name,
                .Message = String.Format(CultureInfo.InvariantCulture, "{0}: {1} ({2}/{3})", verb, name, completed, total)
            })
        End Sub

    End Class

End Namespace
