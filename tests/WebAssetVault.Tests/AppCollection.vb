''' <summary>
''' Every test class joins this collection, so the tests run one at a time (the forms share one
''' UI) and start as Program.Main does: WinForms first, then the image engine's setup.
''' </summary>
<CollectionDefinition("App")>
Public Class AppCollection
    Implements ICollectionFixture(Of AppFixture)
End Class

Public Class AppFixture
    Public Sub New()
        Application.EnableVisualStyles()
        MagickNativeLoader.Configure()
    End Sub
End Class
