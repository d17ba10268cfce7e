Imports System.Diagnostics
Imports System.Globalization
Imports System.Reflection

''' <summary>Web画像管理向けのアバウトダイアログ。</summary>
Public Class AboutForm
    Private Const LatestVersionUrl As String = "https://vendor.example/freesoft/"
    Private Const Dalrilin2Url As String = "https://vendor.example/"

    ''' <summary>
    ''' Icon setup has to run after InitializeComponent, because the designer-created controls must
    ''' exist before their ImageOptions can be assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Services.AppIconHelper.ApplyFormIcon(Me)
        ApplySvgIcons()
    End Sub

    ''' <summary>
    ''' The logo is drawn at 46x46 with Full colorization, while both buttons get 16x16 icons with
    ''' Default colorization, placed to the left of their text.
    ''' </summary>
    Private Sub ApplySvgIcons()
        lblAppLogo.ImageOptions.SvgImage = Services.SvgIconProvider.GetIcon("app_logo")
        lblAppLogo.ImageOptions.SvgImageSize = New Size(46, 46)
        lblAppLogo.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Full

        btnCheckLatest.ImageOptions.SvgImage = Services.SvgIconProvider.GetIcon("update_check")
        btnCheckLatest.ImageOptions.SvgImageSize = New Size(16, 16)
        btnCheckLatest.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        btnCheckLatest.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter

        btnOpenDalrilin.ImageOptions.SvgImage = Services.SvgIconProvider.GetIcon("external_link")
        btnOpenDalrilin.ImageOptions.SvgImageSize = New Size(16, 16)
        btnOpenDalrilin.ImageOptions.SvgImageColorizationMode = DevExpress.Utils.SvgImageColorizationMode.Default
        btnOpenDalrilin.ImageOptions.ImageToTextAlignment = DevExpress.XtraEditors.ImageAlignToText.LeftCenter
    End Sub

    Private Sub AboutForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Placement is computed against Me.Owner, so the dialog's position depends on the form
        ' that owns it.
        Services.FormLocationHelper.ApplyChildFormLocation(Me, Me.Owner, 80)
        Dim asmVersion As Version = Assembly.GetExecutingAssembly().GetName().Version
        Dim versionText As String = If(asmVersion IsNot Nothing,
                                       String.Format(CultureInfo.InvariantCulture, "バージョン {0}.{1}.{2}", asmVersion.Major, asmVersion.Minor, asmVersion.Build),
                                       "バージョン 1.0.0")
        lblVersion.Text = versionText & "  |  Copyright (C) DALRILIN2"
        lblEnvironment.Text = "提供元: HP作成ソフト DALRILIN2 公式フリーソフト"
    End Sub

    Private Sub btnCheckLatest_Click(sender As Object, e As EventArgs) Handles btnCheckLatest.Click
        OpenUrl(LatestVersionUrl)
    End Sub

    Private Sub btnOpenDalrilin_Click(sender As Object, e As EventArgs) Handles btnOpenDalrilin.Click
        OpenUrl(Dalrilin2Url)
    End Sub

    Private Sub lnkCredit_Click(sender As Object, e As EventArgs) Handles lnkCredit.Click
        OpenUrl(Dalrilin2Url)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every error from launching is caught and reported with both the URL and the exception
    ''' message, so a failed browser start never propagates out of the click handlers.
    ''' </summary>
    Private Sub OpenUrl(url As String)
        Try
            ' UseShellExecute = True lets the shell open the URL with the default browser instead
            ' of treating it as an executable.
            Dim psi As New ProcessStartInfo(url) With {.UseShellExecute = True}
            ' Using disposes the returned process handle immediately, and it also accepts Nothing
            ' when no new process is reported.
            Using Process.Start(psi)
            End Using
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(Me,
                                "既定のブラウザを開けませんでした。" & Environment.NewLine & url & Environment.NewLine & ex.Message,
                                "ブラウザ起動エラー",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)
        End Try
    End Sub
End Class
