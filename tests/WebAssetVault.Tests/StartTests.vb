<Collection("App")>
Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensReady()
        Dim env = New AppEnvironment()
        Ui.Run(Sub()
                   Using form = env.OpenMainForm()
                       Assert.Equal("準備完了", form.bsiStatusText.Caption)
                   End Using
               End Sub)
    End Sub
End Class
