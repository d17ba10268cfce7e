Imports DevExpress.Dialogs.Core.Localization

''' <summary>
''' A fresh home and data folder for the program (through HOME and XDG_DATA_HOME), and the main
''' window opened with the settings Program.Main applies.
''' </summary>
Friend Class AppEnvironment
    Public ReadOnly Root As String = NewTempDir()

    Public Sub New()
        Environment.SetEnvironmentVariable("HOME", Root)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Root, ".local", "share"))
        Directory.CreateDirectory(Path.Combine(Root, ".local", "share"))
        Dim storage As New LibraryStorageService(DataDirectory)
        storage.Config.InboxPath = Directory.CreateDirectory(Path.Combine(Root, "Inbox")).FullName
        storage.SaveConfig()
    End Sub

    Public ReadOnly Property DataDirectory As String
        Get
            Return Path.Combine(Root, ".local", "share", "WELDALIA", "WebAssetVault")
        End Get
    End Property

    ''' <summary>Opens the main window on the UI thread, runs the action on it and closes it.</summary>
    Public Sub Use(action As Action(Of MainForm))
        Ui.Run(Sub()
                   Using form = OpenMainForm()
                       action(form)
                   End Using
               End Sub)
    End Sub

    Public Function OpenMainForm() As MainForm
        DevExpress.XtraEditors.WindowsFormsSettings.DefaultFont = New Font("Yu Gothic UI", 9.5!, FontStyle.Regular, GraphicsUnit.Point)
        Dim form As New MainForm()
        form.Show()
        Ui.WaitFor(Function() IsLoaded(form), what:="the loaded inbox")
        Return form
    End Function
End Class
