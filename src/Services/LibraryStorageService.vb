' Persists an app's library settings and per-file metadata (favorite flag, tags, memo) as two
' indented JSON files under one application-data folder, plus a thumbnail cache folder. The
' constructor fixes every path, creates the folders and loads both files once; after that all
' reads and changes work on the in-memory config and metadata store, and each change rewrites the
' affected file whole through WriteJsonAtomic. Every path from callers is turned into a key by
' NormalizePathKey before lookup or comparison, so differently written forms of one path meet on
' one entry. A single lock object serializes the in-memory state and the file writes.
Imports Newtonsoft.Json
Imports System.IO
Imports System.Text
Imports WebAssetVault.Models

Namespace Services
Public Class LibraryStorageService
    ''' <summary>
    ''' Guards _config, _metadataStore and the writes to both JSON files; members ending in Unsafe
    ''' expect the caller to already hold it.
    ''' </summary>
    Private ReadOnly _syncLock As New Object()
    Private ReadOnly _appDataDirectory As String
    Private ReadOnly _configFilePath As String
    Private ReadOnly _metadataFilePath As String
    Private ReadOnly _thumbCacheDirectory As String
    Private _config As LibraryConfig
    Private _metadataStore As AssetMetadataStore

    ''' <summary>
    ''' A non-blank custom directory is used exactly as given, without normalization; otherwise a
    ''' fixed two-level subfolder of the local app-data root is used.
    ''' </summary>
    Public Sub New(Optional customAppDataDirectory As String = Nothing)
        If String.IsNullOrWhiteSpace(customAppDataDirectory) Then
            _appDataDirectory = Path.Combine(ResolveLocalAppDataRoot(), "WELDALIA", "WebAssetVault")
        Else
            _appDataDirectory = customAppDataDirectory
        End If

        _configFilePath = Path.Combine(_appDataDirectory, "library-settings.json")
        _metadataFilePath = Path.Combine(_appDataDirectory, "asset-metadata.json")
        _thumbCacheDirectory = Path.Combine(_appDataDirectory, "ThumbCache")

        ' Both folders are created before loading so the later atomic writes and thumbnail caching
        ' find their directories; CreateDirectory does nothing if they already exist.
        Directory.CreateDirectory(_appDataDirectory)
        Directory.CreateDirectory(_thumbCacheDirectory)

        ' Loading never throws for a missing or unreadable file: each loader falls back to a fresh
        ' default object.
        _config = LoadConfigInternal()
        _metadataStore = LoadMetadataInternal()
    End Sub

    Public ReadOnly Property AppDataDirectory As String
        Get
            Return _appDataDirectory
        End Get
    End Property

    Public ReadOnly Property ThumbnailCacheDirectory As String
        Get
            Return _thumbCacheDirectory
        End Get
    End Property

    Public ReadOnly Property Config As LibraryConfig
        Get
            SyncLock _syncLock
                Return _config
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Turns a path into the key used for every config and metadata comparison: trimmed, made
    ''' absolute (relative input resolves against the current directory) and stripped of trailing
    ''' separators. For example, " C:\Photos\ " becomes "C:\Photos", while "C:\" stays "C:\" because
    ''' it equals its own root. Blank input gives an empty key, and input that GetFullPath rejects
    ''' falls back to the trimmed text.
    ''' </summary>
    Public Shared Function NormalizePathKey(pathValue As String) As String
        If String.IsNullOrWhiteSpace(pathValue) Then Return String.Empty

        Try
            Dim full = Path.GetFullPath(pathValue.Trim())
            Dim root = Path.GetPathRoot(full)
            If Not String.Equals(full, root, StringComparison.OrdinalIgnoreCase) Then
                full = full.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            End If
            Return full
        Catch
            Return pathValue.Trim()
        End Try
    End Function

    Public Sub SaveConfig()
        SyncLock _syncLock
            WriteJsonAtomic(_configFilePath, _config)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs SaveConfig while already holding the lock; SyncLock is re-entrant on the same thread,
    ''' so the nested lock does not block.
    ''' </summary>
    Public Function EnsureDefaultInboxDirectory() As String
        SyncLock _syncLock
            ' An empty, relative or drive-relative inbox path is replaced by a default and
            ' persisted, so the returned value is always an absolute path.
            If Not IsFullyQualifiedPath(_config.InboxPath) Then
                _config.InboxPath = ResolveDefaultInboxPath()
                SaveConfig()
            End If

            ' Creation failures are swallowed, so the returned path may not exist yet; callers
            ' should not assume the folder is there.
            Try
                If Not Directory.Exists(_config.InboxPath) Then
                    Directory.CreateDirectory(_config.InboxPath)
                End If
            Catch
            End Try

            Return _config.InboxPath
        End SyncLock
    End Function

    ''' <summary>
    ''' Tries the Pictures folder, then the Personal (Documents) folder, taking the first that
    ''' resolves to a fully qualified path; if neither does, the inbox goes under the app-data
    ''' folder.
    ''' </summary>
    Private Function ResolveDefaultInboxPath() As String
        Dim candidateRoots As Environment.SpecialFolder() = {
            Environment.SpecialFolder.MyPictures,
            Environment.SpecialFolder.Personal
        }

        For Each root In candidateRoots
            Dim rootPath = String.Empty
            Try
                rootPath = Environment.GetFolderPath(root)
            Catch
                rootPath = String.Empty
            End Try

            If IsFullyQualifiedPath(rootPath) Then
                Return Path.Combine(rootPath, "WebAssetVault_Inbox")
            End If
        Next

        Return Path.Combine(_appDataDirectory, "Inbox")
    End Function

    ''' <summary>
    ''' Candidates are tried in order: local app data as verified, the same folder with DoNotVerify,
    ''' then the temp folder. If the first GetFolderPath throws, the second is skipped too because
    ''' both share one Try. The final GetFullPath turns a relative temp path into an absolute one.
    ''' </summary>
    Private Shared Function ResolveLocalAppDataRoot() As String
        Dim candidates As New List(Of String)()

        Try
            candidates.Add(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData))
            candidates.Add(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.DoNotVerify))
        Catch
        End Try

        Try
            candidates.Add(Path.GetTempPath())
        Catch
        End Try

        For Each candidate In candidates
            If IsFullyQualifiedPath(candidate) Then
                Return candidate
            End If
        Next

        Return Path.GetFullPath(Path.GetTempPath())
    End Function

    ''' <summary>
    ''' Accepts only absolute paths that do not depend on a current drive or directory. On Windows
    ''' "\\server\share" and "C:\x" or "C:/x" pass, while "C:x", "x\y" and a bare "\\" fail.
    ''' </summary>
    Private Shared Function IsFullyQualifiedPath(pathValue As String) As Boolean
        If String.IsNullOrWhiteSpace(pathValue) Then Return False

        Dim trimmed = pathValue.Trim()

        ' On Unix-like systems (Mono) a rooted path such as "/home/a/Pictures" is fully qualified.
        If Path.DirectorySeparatorChar = "/"c Then Return trimmed.StartsWith("/", StringComparison.Ordinal)

        If trimmed.StartsWith("\\", StringComparison.Ordinal) OrElse trimmed.StartsWith("//", StringComparison.Ordinal) Then
            Return trimmed.Length > 2
        End If

        Return trimmed.Length >= 3 AndAlso Char.IsLetter(trimmed(0)) AndAlso trimmed(1) = ":"c AndAlso (trimmed(2) = "\"c OrElse trimmed(2) = "/"c)
    End Function

    ''' <summary>
    ''' Returns False for a blank path, for the inbox folder itself and for a folder already in the
    ''' list, comparing normalized keys without regard to case.
    ''' </summary>
    Public Function AddLibraryFolder(folderPath As String, Optional displayName As String = Nothing) As Boolean
        If String.IsNullOrWhiteSpace(folderPath) Then Return False

        Dim normalized = NormalizePathKey(folderPath)

        SyncLock _syncLock
            If String.Equals(normalized, NormalizePathKey(_config.InboxPath), StringComparison.OrdinalIgnoreCase) Then
                Return False
            End If

            For Each entry In _config.Libraries
                If String.Equals(NormalizePathKey(entry.Path), normalized, StringComparison.OrdinalIgnoreCase) Then
                    Return False
                End If
            Next

            ' Without a display name, the last folder segment is used; for a drive root such as
            ' "D:\" that segment is empty, so the whole key "D:\" becomes the name.
            Dim name = displayName
            If String.IsNullOrWhiteSpace(name) Then
                name = Path.GetFileName(normalized)
                If String.IsNullOrWhiteSpace(name) Then
                    name = normalized
                End If
            End If

            _config.Libraries.Add(New LibraryFolderEntry() With {
                .Name = name,
                .Path = normalized
            })

            ' Writes the file directly rather than through SaveConfig, which would only take the
            ' lock again.
            WriteJsonAtomic(_configFilePath, _config)
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' Removes every entry whose normalized path matches and writes the config only when at least
    ''' one entry was removed.
    ''' </summary>
    Public Function RemoveLibraryFolder(folderPath As String) As Boolean
        Dim normalized = NormalizePathKey(folderPath)

        SyncLock _syncLock
            Dim removed = _config.Libraries.RemoveAll(Function(e) String.Equals(NormalizePathKey(e.Path), normalized, StringComparison.OrdinalIgnoreCase))
            If removed > 0 Then
                WriteJsonAtomic(_configFilePath, _config)
                Return True
            End If
        End SyncLock

        Return False
    End Function

    ''' <summary>
    ''' Repoints the inbox and every matching library entry from the old folder to the new one. A
    ''' matching entry's name is reset to the new folder's last segment, replacing any custom
    ''' display name, unless that segment is empty, as for a drive root. The file is written only if
    ''' something changed.
    ''' </summary>
    Public Sub UpdateLibraryFolderPath(oldFolderPath As String, newFolderPath As String)
        Dim oldNormalized = NormalizePathKey(oldFolderPath)
        Dim newNormalized = NormalizePathKey(newFolderPath)

        SyncLock _syncLock
            Dim changed = False

            If String.Equals(NormalizePathKey(_config.InboxPath), oldNormalized, StringComparison.OrdinalIgnoreCase) Then
                _config.InboxPath = newNormalized
                changed = True
            End If

            For Each [lib] In _config.Libraries
                If String.Equals(NormalizePathKey([lib].Path), oldNormalized, StringComparison.OrdinalIgnoreCase) Then
                    [lib].Path = newNormalized
                    Dim dirName = Path.GetFileName(newNormalized)
                    If Not String.IsNullOrWhiteSpace(dirName) Then
                        [lib].Name = dirName
                    End If
                    changed = True
                End If
            Next

            If changed Then
                WriteJsonAtomic(_configFilePath, _config)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Hands out the record's Clone() result rather than the stored instance, so callers go through
    ''' the setters to change stored metadata.
    ''' </summary>
    Public Function GetMetadata(filePath As String) As AssetMetadataRecord
        Dim key = NormalizePathKey(filePath)
        If String.IsNullOrEmpty(key) Then Return Nothing

        SyncLock _syncLock
            Dim found As AssetMetadataRecord = Nothing
            If _metadataStore.Records.TryGetValue(key, found) AndAlso found IsNot Nothing Then
                Return found.Clone()
            End If

            Return Nothing
        End SyncLock
    End Function

    Public Sub SetFavorite(filePath As String, isFavorite As Boolean)
        Dim key = NormalizePathKey(filePath)
        If String.IsNullOrEmpty(key) Then Return

        SyncLock _syncLock
            ' Creates the record on demand; if the change leaves it empty,
            ' PruneAndSaveMetadataUnsafe drops it again, so clearing the last attribute removes
            ' the entry.
            Dim record = GetOrCreateRecordUnsafe(key)
            record.IsFavorite = isFavorite
            record.UpdatedAtUtc = DateTime.UtcNow
            PruneAndSaveMetadataUnsafe(key, record)
        End SyncLock
    End Sub

    Public Sub SetTags(filePath As String, tags As IEnumerable(Of String))
        Dim key = NormalizePathKey(filePath)
        If String.IsNullOrEmpty(key) Then Return

        ' Tags are cleaned before taking the lock: blanks are dropped, entries trimmed and
        ' case-insensitive duplicates removed, keeping the first spelling. For example {" Cat",
        ' "cat", "", "Dog"} becomes {"Cat", "Dog"}.
        Dim normalizedTags = New List(Of String)()
        Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        If tags IsNot Nothing Then
            For Each item In tags
                If String.IsNullOrWhiteSpace(item) Then Continue For
                Dim trimmed = item.Trim()
                If seen.Add(trimmed) Then
                    normalizedTags.Add(trimmed)
                End If
            Next
        End If

        SyncLock _syncLock
            Dim record = GetOrCreateRecordUnsafe(key)
            ' The list replaces the previous tags entirely; nothing is merged.
            record.Tags = normalizedTags
            record.UpdatedAtUtc = DateTime.UtcNow
            PruneAndSaveMetadataUnsafe(key, record)
        End SyncLock
    End Sub

    Public Sub SetMemo(filePath As String, memo As String)
        Dim key = NormalizePathKey(filePath)
        If String.IsNullOrEmpty(key) Then Return

        SyncLock _syncLock
            Dim record = GetOrCreateRecordUnsafe(key)
            ' A Nothing memo is stored as an empty string.
            record.Memo = (If(memo, String.Empty)).Trim()
            record.UpdatedAtUtc = DateTime.UtcNow
            PruneAndSaveMetadataUnsafe(key, record)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Merges the tags of all records case-insensitively; the casing kept is the first one met
    ''' while enumerating the dictionary. The result is then sorted by current culture, ignoring
    ''' case.
    ''' </summary>
    Public Function GetAllDistinctTags() As List(Of String)
        SyncLock _syncLock
            Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

            For Each kv In _metadataStore.Records
                If kv.Value Is Nothing OrElse kv.Value.Tags Is Nothing Then Continue For
                For Each tag In kv.Value.Tags
                    If String.IsNullOrWhiteSpace(tag) Then Continue For
                    seen.Add(tag.Trim())
                Next
            Next

            Dim result = seen.ToList()
            result.Sort(StringComparer.CurrentCultureIgnoreCase)
            Return result
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns the stored normalized keys, not the paths as callers first passed them.
    ''' </summary>
    Public Function GetFavoriteFilePaths() As List(Of String)
        SyncLock _syncLock
            Dim result As New List(Of String)()
            For Each kv In _metadataStore.Records
                If kv.Value IsNot Nothing AndAlso kv.Value.IsFavorite Then
                    result.Add(kv.Key)
                End If
            Next
            Return result
        End SyncLock
    End Function

    Public Sub RelocateFileMetadata(oldFilePath As String, newFilePath As String)
        RelocateFilesMetadata({
            New RenamePair() With {
                .OldPath = oldFilePath,
                .NewPath = newFilePath
            }
        })
    End Sub

    ''' <summary>
    ''' Works in two phases: matching records are first removed and queued under their new keys, and
    ''' only then reinserted. This makes a swap work: with pairs (A→B, B→A), phase one takes A's
    ''' record, then B's, and phase two stores A's record under B and B's under A. An in-place move
    ''' would make the second pair pick up A's record, which had just been placed under B.
    ''' </summary>
    Public Sub RelocateFilesMetadata(pairs As IEnumerable(Of RenamePair))
        If pairs Is Nothing Then Return

        SyncLock _syncLock
            Dim relocated As New List(Of Tuple(Of String, AssetMetadataRecord))()
            Dim changed = False

            For Each pair In pairs
                If pair Is Nothing Then Continue For

                Dim oldKey = NormalizePathKey(pair.OldPath)
                Dim newKey = NormalizePathKey(pair.NewPath)

                ' Pairs with a blank side or with the same normalized key on both sides are
                ' skipped.
                If String.IsNullOrEmpty(oldKey) OrElse String.IsNullOrEmpty(newKey) OrElse String.Equals(oldKey, newKey, StringComparison.OrdinalIgnoreCase) Then
                    Continue For
                End If

                Dim record As AssetMetadataRecord = Nothing
                If _metadataStore.Records.TryGetValue(oldKey, record) AndAlso record IsNot Nothing Then
                    relocated.Add(Tuple.Create(newKey, record.Clone()))
                    _metadataStore.Records.Remove(oldKey)
                    changed = True
                End If
            Next

            For Each item In relocated
                ' Any record already stored under a target key is overwritten.
                _metadataStore.Records(item.Item1) = item.Item2
            Next

            If changed Then
                WriteJsonAtomic(_metadataFilePath, _metadataStore)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Rewrites the keys of all files below a renamed or moved folder. For example, with old "C:\A"
    ''' and new "D:\B", the key "C:\A\x\y.png" keeps the relative part "x\y.png" and becomes
    ''' "D:\B\x\y.png".
    ''' </summary>
    Public Sub RelocateDirectoryMetadata(oldDirectoryPath As String, newDirectoryPath As String)
        Dim oldKey = NormalizePathKey(oldDirectoryPath)
        Dim newKey = NormalizePathKey(newDirectoryPath)

        If String.IsNullOrEmpty(oldKey) OrElse String.IsNullOrEmpty(newKey) OrElse String.Equals(oldKey, newKey, StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        ' The trailing separator keeps "C:\A" from matching keys under a sibling such as "C:\AB".
        ' It also means a record keyed exactly at the folder itself is not moved.
        Dim oldPrefix = oldKey & Path.DirectorySeparatorChar

        SyncLock _syncLock
            ' Moves are collected first because the dictionary cannot change while it is being
            ' enumerated.
            Dim moved As New List(Of Tuple(Of String, String, AssetMetadataRecord))()
            For Each kv In _metadataStore.Records
                If kv.Key.StartsWith(oldPrefix, StringComparison.OrdinalIgnoreCase) Then
                    Dim relative = kv.Key.Substring(oldPrefix.Length)
                    Dim targetKey = Path.Combine(newKey, relative)
                    moved.Add(Tuple.Create(kv.Key, NormalizePathKey(targetKey), kv.Value.Clone()))
                End If
            Next

            If moved.Count = 0 Then Return

            ' All old keys are removed before any new key is inserted, so a target key that equals
            ' another moved entry's old key is not removed after being written.
            For Each item In moved
                _metadataStore.Records.Remove(item.Item1)
            Next

            For Each item In moved
                _metadataStore.Records(item.Item2) = item.Item3
            Next

            WriteJsonAtomic(_metadataFilePath, _metadataStore)
        End SyncLock
    End Sub

    Public Sub RemoveFileMetadata(filePath As String)
        Dim key = NormalizePathKey(filePath)
        If String.IsNullOrEmpty(key) Then Return

        SyncLock _syncLock
            Dim removed = _metadataStore.Records.Remove(key)
            If removed Then
                WriteJsonAtomic(_metadataFilePath, _metadataStore)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Uses the same separator-terminated prefix as RelocateDirectoryMetadata, so only entries
    ''' strictly inside the folder are removed, and the file is written only when something was
    ''' removed.
    ''' </summary>
    Public Sub RemoveDirectoryMetadata(directoryPath As String)
        Dim key = NormalizePathKey(directoryPath)
        If String.IsNullOrEmpty(key) Then Return

        Dim prefix = key & Path.DirectorySeparatorChar

        SyncLock _syncLock
            Dim keysToRemove = _metadataStore.Records.Keys.Where(Function(k) k.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)).ToList()
            If keysToRemove.Count = 0 Then Return

            For Each targetKey In keysToRemove
                _metadataStore.Records.Remove(targetKey)
            Next

            WriteJsonAtomic(_metadataFilePath, _metadataStore)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Splits free text on comma, ideographic comma, semicolon and hash, then trims and
    ''' de-duplicates without regard to case. For example "red, Blue;RED#  " gives ["red", "Blue"].
    ''' </summary>
    Public Shared Function ParseTagsInput(rawInput As String) As List(Of String)
        Dim result As New List(Of String)()
        If String.IsNullOrWhiteSpace(rawInput) Then Return result

        Dim seen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim segments = rawInput.Split(New Char() {","c, "、"c, ";"c, "#"c}, StringSplitOptions.RemoveEmptyEntries)
        For Each segment In segments
            Dim tag = segment.Trim()
            If String.IsNullOrEmpty(tag) Then Continue For
            If seen.Add(tag) Then
                result.Add(tag)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Also replaces a Nothing value stored under the key with a new record.
    ''' </summary>
    Private Function GetOrCreateRecordUnsafe(normalizedKey As String) As AssetMetadataRecord
        Dim record As AssetMetadataRecord = Nothing
        If Not _metadataStore.Records.TryGetValue(normalizedKey, record) OrElse record Is Nothing Then
            record = New AssetMetadataRecord()
            _metadataStore.Records(normalizedKey) = record
        End If

        Return record
    End Function

    ''' <summary>
    ''' A record that reports IsEmpty is deleted rather than saved, keeping records without metadata
    ''' out of the file. The whole store is written in either case.
    ''' </summary>
    Private Sub PruneAndSaveMetadataUnsafe(normalizedKey As String, record As AssetMetadataRecord)
        If record.IsEmpty() Then
            _metadataStore.Records.Remove(normalizedKey)
        Else
            _metadataStore.Records(normalizedKey) = record
        End If

        WriteJsonAtomic(_metadataFilePath, _metadataStore)
    End Sub

    ''' <summary>
    ''' A missing file or a file that deserializes to Nothing (such as a file holding "null") gives
    ''' defaults without a backup. Any exception while reading or parsing first copies the file
    ''' aside.
    ''' </summary>
    Private Function LoadConfigInternal() As LibraryConfig
        If Not File.Exists(_configFilePath) Then
            Return New LibraryConfig()
        End If

        Try
            Dim json = File.ReadAllText(_configFilePath, Encoding.UTF8)
            Dim loadedConfig = JsonConvert.DeserializeObject(Of LibraryConfig)(json)
            If loadedConfig Is Nothing Then Return New LibraryConfig()

            If loadedConfig.Libraries Is Nothing Then
                loadedConfig.Libraries = New List(Of LibraryFolderEntry)()
            End If

            ' Entries that are Nothing or have a blank path are dropped, so later comparisons can
            ' read entry.Path without null checks.
            loadedConfig.Libraries.RemoveAll(Function(item) item Is Nothing OrElse String.IsNullOrWhiteSpace(item.Path))

            ' Files older than the current schema (6) drop their stored pane and window layout. The
            ' version is raised only in memory and is written on the next save.
            If loadedConfig.SchemaVersion < LibraryConfig.CurrentSchemaVersion Then
                loadedConfig.LeftPaneWidth = 0
                loadedConfig.RightPaneWidth = 0
                loadedConfig.HasWindowLocation = False
                loadedConfig.WindowLeft = 0
                loadedConfig.WindowTop = 0
                loadedConfig.WindowWidth = 0
                loadedConfig.WindowHeight = 0
                loadedConfig.IsMaximized = False
                loadedConfig.SchemaVersion = LibraryConfig.CurrentSchemaVersion
            End If

            Return loadedConfig
        Catch
            BackupCorruptedFile(_configFilePath)
            Return New LibraryConfig()
        End Try
    End Function

    ''' <summary>
    ''' Keys are normalized again on load, so entries written under different spellings of one path
    ''' collapse to a single key, with the later entry winning. Nothing values and keys that
    ''' normalize to empty are skipped, and a missing tag list becomes an empty one.
    ''' </summary>
    Private Function LoadMetadataInternal() As AssetMetadataStore
        If Not File.Exists(_metadataFilePath) Then
            Return New AssetMetadataStore()
        End If

        Try
            Dim json = File.ReadAllText(_metadataFilePath, Encoding.UTF8)
            Dim store = JsonConvert.DeserializeObject(Of AssetMetadataStore)(json)
            Dim normalizedStore As New AssetMetadataStore()

            If store IsNot Nothing AndAlso store.Records IsNot Nothing Then
                For Each kv In store.Records
                    Dim normalizedKey = NormalizePathKey(kv.Key)
                    If String.IsNullOrEmpty(normalizedKey) OrElse kv.Value Is Nothing Then Continue For
                    If kv.Value.Tags Is Nothing Then kv.Value.Tags = New List(Of String)()
                    normalizedStore.Records(normalizedKey) = kv.Value
                Next
            End If

            Return normalizedStore
        Catch
            BackupCorruptedFile(_metadataFilePath)
            Return New AssetMetadataStore()
        End Try
    End Function

    ''' <summary>
    ''' The copy is named with the local time to the second and overwrites an existing backup of
    ''' that name. The damaged file itself stays in place until the next save replaces it. Errors
    ''' are swallowed so that loading can still fall back to defaults.
    ''' </summary>
    Private Shared Sub BackupCorruptedFile(filePath As String)
        Try
            If File.Exists(filePath) Then
                Dim backupPath = filePath & ".corrupted_" & DateTime.Now.ToString("yyyyMMddHHmmss") & ".bak"
                File.Copy(filePath, backupPath, True)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes the full JSON (UTF-8 without a byte-order mark) to a uniquely named temp file next to
    ''' the target, then swaps it in with File.Replace, or File.Move when there is no target yet.
    ''' Keeping the temp file in the same folder keeps both operations on one volume. An interrupted
    ''' write therefore leaves either the old file or the new one, not a half-written target.
    ''' </summary>
    Private Shared Sub WriteJsonAtomic(filePath As String, payload As Object)
        Dim directoryPath = Path.GetDirectoryName(filePath)
        If Not String.IsNullOrEmpty(directoryPath) AndAlso Not Directory.Exists(directoryPath) Then
            Directory.CreateDirectory(directoryPath)
        End If

        Dim tempPath As String = filePath & ".tmp_" & Guid.NewGuid().ToString("N")
        Dim json = JsonConvert.SerializeObject(payload, Formatting.Indented)
        File.WriteAllText(tempPath, json, New UTF8Encoding(False))

        Try
            If File.Exists(filePath) Then
                File.Replace(tempPath, filePath, Nothing, True)
            Else
                File.Move(tempPath, filePath)
            End If
        Catch
            ' If the swap fails, the temp content is copied over the target instead. The temp file
            ' is deleted whether or not that copy succeeds, and an exception from the copy still
            ' propagates to the caller.
            Try
                File.Copy(tempPath, filePath, True)
            Finally
                Try
                    If File.Exists(tempPath) Then File.Delete(tempPath)
                Catch
                End Try
            End Try
        End Try
    End Sub
End Class
End Namespace
