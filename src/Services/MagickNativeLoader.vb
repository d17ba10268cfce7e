' Finds the Magick.NET native DLL that matches the process architecture and makes it load from
' that folder. Configure searches a fixed list of folders under the application base and assembly
' directories. It then sets the Windows DLL search directory, preloads the DLL, and passes the
' folder to Magick.NET by reflection; on Unix it also opens the shared object with dlopen. A lock
' and a one-shot flag make this sequence run once per process, even when it fails.
' VerifyRuntimeAvailable calls Configure, then queries Magick.NET to confirm the native side
' works.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports ImageMagick

Namespace Services
    ''' <summary>
    ''' Magick.NET のネイティブ DLL が正しい library path から解決されるよう初期化する。
    ''' </summary>
    Public NotInheritable Class MagickNativeLoader

        <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Private Shared Function SetDllDirectory(lpPathName As String) As Boolean
        End Function

        <DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Private Shared Function LoadLibrary(lpFileName As String) As IntPtr
        End Function

        Private Shared ReadOnly _syncLock As New Object()
        ''' <summary>
        ''' Set in the Finally of the first Configure call whether or not the search succeeded, so
        ''' later calls return at once and the search is never retried.
        ''' </summary>
        Private Shared _isConfigured As Boolean = False
        ''' <summary>
        ''' Stays empty until a candidate folder that contains the native DLL is found; also exposed
        ''' through ResolvedNativeDirectory.
        ''' </summary>
        Private Shared _resolvedNativeDir As String = String.Empty
        Private Shared _resolvedNativeDllPath As String = String.Empty

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property ResolvedNativeDirectory As String
            Get
                Return _resolvedNativeDir
            End Get
        End Property

        Public Shared Sub Configure()
            ' The lock stops concurrent first callers from searching and loading twice; a second
            ' caller waits, then sees the flag set.
            SyncLock _syncLock
                If _isConfigured Then
                    Return
                End If

                Try
                    Dim archFolder As String = String.Empty
                    Dim ridFolder As String = String.Empty
                    Dim nativeFileName As String = String.Empty

                    GetNativeTarget(archFolder, ridFolder, nativeFileName)

                    Dim baseDir As String = AppDomain.CurrentDomain.BaseDirectory
                    Dim assemblyDir As String = String.Empty
                    Try
                        ' Any failure here leaves assemblyDir empty, so only the base directory is
                        ' searched.
                        assemblyDir = Path.GetDirectoryName(GetType(MagickNativeLoader).Assembly.Location)
                    Catch
                    End Try

                    Dim roots As New List(Of String)
                    If Not String.IsNullOrWhiteSpace(baseDir) Then
                        roots.Add(baseDir)
                    End If
                    ' The assembly folder becomes a second root only when it differs from the base
                    ' directory ignoring case, so no folder is probed twice.
                    If Not String.IsNullOrWhiteSpace(assemblyDir) AndAlso
                       Not String.Equals(baseDir, assemblyDir, StringComparison.OrdinalIgnoreCase) Then
                        roots.Add(assemblyDir)
                    End If

                    ' Five candidates per root, in priority order; for an x64 process under base
                    ' directory B they are B\libs\x64, B\libs, B\runtimes\win-x64\native, B\x64,
                    ' then B itself.
                    Dim candidatePaths As New List(Of String)
                    For Each root In roots
                        candidatePaths.Add(Path.Combine(root, "libs", archFolder))
                        candidatePaths.Add(Path.Combine(root, "libs"))
                        candidatePaths.Add(Path.Combine(root, "runtimes", ridFolder, "native"))
                        candidatePaths.Add(Path.Combine(root, archFolder))
                        candidatePaths.Add(root)
                    Next

                    For Each candidate In candidatePaths
                        If Not String.IsNullOrEmpty(candidate) AndAlso Directory.Exists(candidate) Then
                            Dim nativeDllPath = Path.Combine(candidate, nativeFileName)
                            If File.Exists(nativeDllPath) Then
                                _resolvedNativeDir = candidate
                                _resolvedNativeDllPath = nativeDllPath
                                ' The first folder that holds the file wins; later candidates are
                                ' not checked.
                                Exit For
                            End If
                        End If
                    Next

                    If Not String.IsNullOrEmpty(_resolvedNativeDir) Then
                        ' Adds the folder to the Windows DLL search path so the native DLL's own
                        ' dependencies resolve there; the return value is ignored.
                        SetDllDirectory(_resolvedNativeDir)
                        If File.Exists(_resolvedNativeDllPath) Then
                            ' Loading by full path first means a later load by the same module
                            ' name gets this already-loaded copy.
                            LoadLibrary(_resolvedNativeDllPath)
                        End If
                        TryInvokeMagickSetNativeDirectory(_resolvedNativeDir)
                    End If
                Catch
                Finally
                    _isConfigured = True
                End Try
                ' Under Mono on Linux the engine is a .so beside the exe. It is opened here, before
                ' Magick.NET loads it, with its own symbols first (RTLD_DEEPBIND): the engine carries
                ' its own GLib and cairo, which must not mix with those System.Drawing has loaded.
                If Environment.OSVersion.Platform = PlatformID.Unix Then
                    ' Reached only on the first call, because later calls return before this
                    ' point.
                    TryOpenUnixNative()
                End If
            End SyncLock
        End Sub

        <DllImport("libdl.so.2", CharSet:=CharSet.Ansi)>
        Private Shared Function dlopen(fileName As String, flags As Integer) As IntPtr
        End Function

        Private Shared Sub TryOpenUnixNative()
            Const RTLD_NOW As Integer = 2
            Const RTLD_DEEPBIND As Integer = 8
            Try
                Dim archFolder = String.Empty
                Dim ridFolder = String.Empty
                Dim nativeFileName = String.Empty
                GetNativeTarget(archFolder, ridFolder, nativeFileName)
                ' Built from the Windows file name, so for x64 the path is the base directory plus
                ' "libMagick.Native-Q8-x64.dll.so"; nothing is opened if that file is absent.
                Dim soPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lib" & nativeFileName & ".so")
                If File.Exists(soPath) Then
                    ' RTLD_NOW resolves all symbols at load time; the returned handle is not kept,
                    ' and a failed open is ignored.
                    dlopen(soPath, RTLD_NOW Or RTLD_DEEPBIND)
                End If
            Catch
            End Try
        End Sub

        Private Shared Sub GetNativeTarget(ByRef archFolder As String, ByRef ridFolder As String, ByRef nativeFileName As String)
            ' ARM64 is tested first because Environment.Is64BitProcess is also true for an ARM64
            ' process and would otherwise select the x64 DLL.
            If IsArm64Process() Then
                archFolder = "arm64"
                ridFolder = "win-arm64"
                nativeFileName = "Magick.Native-Q8-arm64.dll"
            ElseIf Environment.Is64BitProcess Then
                archFolder = "x64"
                ridFolder = "win-x64"
                nativeFileName = "Magick.Native-Q8-x64.dll"
            Else
                archFolder = "x86"
                ridFolder = "win-x86"
                nativeFileName = "Magick.Native-Q8-x86.dll"
            End If
        End Sub

        Private Shared Function IsArm64Process() As Boolean
            Try
                ' If the architecture query throws, the process is treated as non-ARM and gets the
                ' x64 or x86 choice.
                Return RuntimeInformation.ProcessArchitecture = Architecture.Arm64
            Catch
                Return False
            End Try
        End Function

        <MethodImpl(MethodImplOptions.NoInlining)>
        Private Shared Sub TryInvokeMagickSetNativeDirectory(nativeDir As String)
            Try
                ' Looked up by reflection, so the call is skipped without error when the
                ' referenced Magick.NET has no public static SetNativeLibraryDirectory(String).
                Dim method = GetType(MagickNET).GetMethod("SetNativeLibraryDirectory", BindingFlags.Public Or BindingFlags.Static, Nothing, New Type() {GetType(String)}, Nothing)
                If method IsNot Nothing Then
                    method.Invoke(Nothing, New Object() {nativeDir})
                End If
            Catch
            End Try
        End Sub

        <MethodImpl(MethodImplOptions.NoInlining)>
        Public Shared Function VerifyRuntimeAvailable(ByRef errorMessage As String) As Boolean
            ' Configure runs first so the probe below loads the DLL from the resolved folder.
            Configure()
            errorMessage = String.Empty

            Try
                ' Reading Delegates and Version makes Magick.NET call into the native library; a
                ' load failure surfaces as the exception handled below, and empty values also
                ' count as failure.
                Dim delegatesInfo = MagickNET.Delegates
                If Not String.IsNullOrWhiteSpace(MagickNET.Version) AndAlso
                   Not String.IsNullOrWhiteSpace(delegatesInfo) Then
                    Return True
                End If

                errorMessage = "画像処理エンジン（Magick.NET）のネイティブ情報を取得できませんでした。"
                Return False
            Catch ex As Exception
                Dim archFolder = String.Empty
                Dim ridFolder = String.Empty
                Dim nativeFileName = String.Empty
                GetNativeTarget(archFolder, ridFolder, nativeFileName)

                errorMessage =
                    "画像処理エンジン（Magick.NET）の読み込みに失敗しました。" & Environment.NewLine &
                    $"実行フォルダ配下の libs\{archFolder}\{nativeFileName} が正しく配置されているか確認してください。" & Environment.NewLine &
                    $"詳細: {ex.Message}"
                Return False
            End Try
        End Function

    End Class
End Namespace
