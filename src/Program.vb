' Starts the Windows Forms application: Main first installs an assembly resolver that probes a
' libs folder next to the executable, then installs global exception handlers, sets Japanese
' culture on the startup thread, and finally hands off to InitializeAndRunMainForm. That last
' method configures the image library, DevExpress skins, font and dialog localizer, then runs
' MainForm until it closes. The order matters: the resolver must exist before any method that
' references library types is compiled, which is why the final step is kept out of Main and marked
' NoInlining. The nested localizer supplies Japanese dialog texts and defers every other id to its
' base class.
Imports System.IO
Imports System.Reflection
Imports System.Globalization
Imports System.Threading
Imports System.Runtime.CompilerServices
Imports DevExpress.Dialogs.Core.Localization
Imports DevExpress.Skins
Imports DevExpress.XtraEditors
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils.Localization
Imports WebAssetVault.Services

Public NotInheritable Class Program
    ''' <summary>
    ''' The private constructor blocks instantiation, since every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Windows Forms and the shell dialogs it opens need a single-threaded apartment on the UI
    ''' thread.
    ''' </summary>
    <STAThread>
    Public Shared Sub Main()
        ' This must run first so that libraries under libs can already be found when later code
        ' loads them.
        RegisterLibsAssemblyResolver()
        RegisterGlobalExceptionHandlers()
        ' Only the startup thread is changed here. Threads created later keep the system default
        ' culture unless they set their own.
        Dim ja As New CultureInfo("ja-JP")
        ' デフォルトのスレッドカルチャーを設定
        Thread.CurrentThread.CurrentCulture = ja
        Thread.CurrentThread.CurrentUICulture = ja
        ' Both calls must come before any window or control is created, or
        ' SetCompatibleTextRenderingDefault throws.
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        InitializeAndRunMainForm()
    End Sub

    Private Shared Sub RegisterLibsAssemblyResolver()
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender As Object, args As ResolveEventArgs) As Assembly
                Try
                    Dim requested = New AssemblyName(args.Name)
                    Dim baseDir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "libs")

                    ' Satellite resource assemblies are looked for in a culture subfolder. For
                    ' example, Foo.resources with culture ja-JP tries libs\ja-JP\Foo.resources.dll
                    ' and then libs\ja\Foo.resources.dll. A neutral culture (empty name) starts at
                    ' the ja folder.
                    If requested.Name.EndsWith(".resources", StringComparison.OrdinalIgnoreCase) Then
                        Dim lang = If(requested.CultureInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(requested.CultureInfo.Name), requested.CultureInfo.Name, "ja")
                        Dim localPath = Path.Combine(baseDir, lang, requested.Name & ".dll")
                        If File.Exists(localPath) Then
                            Return Assembly.LoadFrom(localPath)
                        End If

                        Dim fallbackPath = Path.Combine(baseDir, "ja", requested.Name & ".dll")
                        If File.Exists(fallbackPath) Then
                            Return Assembly.LoadFrom(fallbackPath)
                        End If
                    Else
                        ' Other assemblies are matched by simple name only, as libs\Name.dll.
                        ' Version and public key token are not compared.
                        Dim direct = Path.Combine(baseDir, requested.Name & ".dll")
                        If File.Exists(direct) Then
                            Return Assembly.LoadFrom(direct)
                        End If
                    End If
                Catch
                End Try
                ' Any failure, such as a malformed name or a load error, is swallowed. Returning
                ' Nothing lets the runtime report its usual load failure.
                Return Nothing
            End Function
    End Sub

    Private Shared Sub RegisterGlobalExceptionHandlers()
        ' CatchException routes exceptions from the UI thread to Application.ThreadException
        ' instead of ending the process.
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler Application.ThreadException, AddressOf OnUiThreadException
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf OnDomainUnhandledException
        AddHandler TaskScheduler.UnobservedTaskException, AddressOf OnUnobservedTaskException
    End Sub

    Private Shared Sub OnUiThreadException(sender As Object, e As ThreadExceptionEventArgs)
        ' After this handler returns, the message loop keeps running, so the user is told they can
        ' continue.
        ShowUnexpectedErrorMessage(e.Exception, True)
    End Sub

    Private Shared Sub OnDomainUnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
        ' By the time this event fires the process is going to end. ExceptionObject need not be an
        ' Exception, so TryCast may yield Nothing, and the message then shows a generic detail.
        ShowUnexpectedErrorMessage(TryCast(e.ExceptionObject, Exception), False)
    End Sub

    Private Shared Sub OnUnobservedTaskException(sender As Object, e As UnobservedTaskExceptionEventArgs)
        ' Marking the exception observed keeps faulted tasks from escalating. No message is shown
        ' for them.
        e.SetObserved()
    End Sub

    Private Shared Sub ShowUnexpectedErrorMessage(ex As Exception, canContinue As Boolean)
        ' Errors while showing the box are swallowed so that an exception handler never throws a
        ' new exception itself.
        Try
            Dim header = If(canContinue,
            "予期しないエラーが発生しました。操作はそのまま続けられますが、問題が続く場合はアプリを再起動してください。",
            "予期しないエラーが発生したため、アプリを終了します。")
            Dim detail = If(ex IsNot Nothing, ex.Message, "不明なエラー")
            MessageBox.Show(header & Environment.NewLine & Environment.NewLine & "詳細: " & detail,
                        "WebP・AVIF・SVG対応 Web画像管理ビューワー by WELDALIA",
                        MessageBoxButtons.OK,
                        If(canContinue, MessageBoxIcon.Warning, MessageBoxIcon.Error))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Overrides texts for DevExpress file and folder dialogs. It becomes active only when
    ''' InitializeAndRunMainForm assigns it.
    ''' </summary>
    Private NotInheritable Class JapaneseDialogsLocalizer
        Inherits DialogsResXLocalizer

        ''' <summary>
        ''' Shared and filled once; entries are only read afterwards. Placeholders such as {0} and
        ''' {1} are filled by the dialogs that use each string.
        ''' </summary>
        Private Shared ReadOnly Texts As Dictionary(Of DialogsStringId, String) = New Dictionary(Of DialogsStringId, String)() From {
            {DialogsStringId.AllFilesFilter, "すべてのファイル"},
            {DialogsStringId.DefaultDirNameSaveStr, "新しいフォルダー"},
            {DialogsStringId.DefaultDirNameStr, "新しいフォルダー"},
            {DialogsStringId.DescriptionSaveStr, "新しいフォルダーの作成"},
            {DialogsStringId.DescriptionStr, "フォルダーの参照"},
            {DialogsStringId.DirNameLabelStr, "フォルダー:"},
            {DialogsStringId.DlgMoveLabelText, "移動先:"},
            {DialogsStringId.DlgLinkLabelText, "リンクの作成先:"},
            {DialogsStringId.DlgCopyLabelText, "コピー先:"},
            {DialogsStringId.Explorer, "エクスプローラー"},
            {DialogsStringId.FileNotFound, "'{0}' が見つかりません。名前を確認してから、もう一度やり直してください。"},
            {DialogsStringId.PathNotFound, "パスが存在しません。" & vbCrLf & "パスを確認してから、もう一度やり直してください。"},
            {DialogsStringId.FileOpenErrorMsg, "ファイルが見つかりません。" & vbCrLf & "ファイル名を確認してから、もう一度やり直してください。"},
            {DialogsStringId.FileOpenErrorHeaderMsg, "ファイル名が正しくありません。"},
            {DialogsStringId.FileOverwriteWarningMsg, "{0} は既に存在します。" & vbCrLf & "上書きしますか?"},
            {DialogsStringId.CreatePathWarningMsg, "{0} は存在しません。" & vbCrLf & "作成しますか?"},
            {DialogsStringId.InvalidDirMsgTemplate, "フォルダー名が正しくありません。"},
            {DialogsStringId.InaccessiblePlace, "この場所は、このプログラムでは開けません。" & vbCrLf & "別の場所を選んでください。"},
            {DialogsStringId.LocationRequiresElevationMsgTemplate, "{0}" & vbCrLf & "この場所に保存するアクセス許可がありません。" & vbCrLf & "アクセス許可については管理者に問い合わせてください。" & vbCrLf & vbCrLf & "代わりに {1} フォルダーに保存しますか?"},
            {DialogsStringId.OverwriteCaption, "名前を付けて保存の確認"},
            {DialogsStringId.ReadOnlyError, "このファイルは読み取り専用です。" & vbCrLf & "別のファイル名でもう一度やり直してください。"},
            {DialogsStringId.RootFolderError, "エラー"},
            {DialogsStringId.ConfirmObjectMoving, "「{0}」を「{1}」に移動しますか?"},
            {DialogsStringId.ConfirmCreatingShortcutToObject, "「{0}」へのショートカットを「{1}」フォルダーに作成しますか?"},
            {DialogsStringId.ConfirmObjectCopying, "「{0}」を「{1}」にコピーしますか?"},
            {DialogsStringId.ExtraLargeIcons, "特大アイコン"},
            {DialogsStringId.LargeIcons, "大アイコン"},
            {DialogsStringId.MediumIcons, "中アイコン"},
            {DialogsStringId.SmallIcons, "小アイコン"},
            {DialogsStringId.ViewText_Details, "詳細"},
            {DialogsStringId.ViewText_Tiles, "並べて表示"},
            {DialogsStringId.ViewText_Content, "コンテンツ"},
            {DialogsStringId.Menu_OpenSelection, "選択(&L)"},
            {DialogsStringId.Menu_Expand, "展開(&A)"},
            {DialogsStringId.Menu_Collapse, "折りたたむ(&A)"},
            {DialogsStringId.Menu_Open, "開く(&O)"},
            {DialogsStringId.Menu_OpenWithCommandText, "プログラムから開く(&H)"},
            {DialogsStringId.Menu_ShowInExplorer, "ファイルの場所を開く(&I)"},
            {DialogsStringId.Menu_Rename, "名前の変更(&M)"},
            {DialogsStringId.Menu_Edit, "編集(&E)"},
            {DialogsStringId.Menu_Format, "フォーマット(&A)..."},
            {DialogsStringId.Menu_Eject, "取り出し(&J)"},
            {DialogsStringId.Menu_CreateShortcut, "ショートカットの作成(&S)"},
            {DialogsStringId.Menu_ExtractAll, "すべて展開(&T)..."},
            {DialogsStringId.Menu_PreviousVersions, "以前のバージョンの復元(&V)"},
            {DialogsStringId.Menu_GrantAccess, "アクセスを許可する(&G)"},
            {DialogsStringId.Menu_FileOwnership, "ファイルの所有権"},
            {DialogsStringId.Menu_PinToQuickAccess, "クイック アクセスにピン留めする"},
            {DialogsStringId.Menu_Manage, "管理(&G)"},
            {DialogsStringId.Menu_MapNetworkDrive, "ネットワーク ドライブの割り当て(&N)..."},
            {DialogsStringId.Menu_DisconnectNetworkDrive, "ネットワーク ドライブの切断(&C)..."},
            {DialogsStringId.Menu_Personalize, "個人用設定(&R)"},
            {DialogsStringId.Menu_DisplaySettings, "ディスプレイ設定(&D)"},
            {DialogsStringId.Menu_Properties, "プロパティ(&R)"},
            {DialogsStringId.Menu_AddNetworkPlace, "ネットワークの場所を追加する(&L)"},
            {DialogsStringId.PreviewLoading, "読み込んでいます..."},
            {DialogsStringId.PreviewFolderEmpty, "このフォルダーは空です。"},
            {DialogsStringId.PreviewSelectedFile, "プレビューするファイルを選択してください。"},
            {DialogsStringId.PreviewUnavailable, "プレビューを利用できません。"}
        }

        Public Overrides Function GetLocalizedString(id As DialogsStringId) As String
            Dim text As String = Nothing
            ' Ids missing from the table fall back to the base ResX localizer, so an unlisted id
            ' still gets a text.
            If Texts.TryGetValue(id, text) Then Return text
            Return MyBase.GetLocalizedString(id)
        End Function
    End Class

    ''' <summary>
    ''' NoInlining keeps this body from being compiled as part of Main. Its references to MainForm,
    ''' DevExpress and the loader are then resolved only after the assembly resolver is registered.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining)>
    Private Shared Sub InitializeAndRunMainForm()
        ' Runs before any DevExpress setting or form creation in this method.
        MagickNativeLoader.Configure()
        ' The DPI, skin and compact-UI settings are global and affect only forms and controls
        ' created after they are set.
        DevExpress.XtraEditors.WindowsFormsSettings.SetDPIAware()
        DevExpress.Skins.SkinManager.EnableFormSkins()
        DevExpress.Skins.SkinManager.EnableMdiFormSkins()
        DevExpress.XtraEditors.WindowsFormsSettings.CompactUIMode = DevExpress.Utils.DefaultBoolean.Default
        DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("DevExpress Style")
        ' The default font must be set before controls are created, since existing controls keep
        ' their font.
        DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = New Drawing.Font("Yu Gothic UI", 9.5!, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point)
        ' Assigning Active swaps in the Japanese texts for every DevExpress dialog opened from
        ' here on.
        DevExpress.Dialogs.Core.Localization.DialogsLocalizer.Active = New JapaneseDialogsLocalizer()
        ' Run returns when this form closes, and Using then disposes the form before Main ends.
        Using mainWindow As New MainForm()
            Application.Run(mainWindow)
        End Using
    End Sub
End Class
