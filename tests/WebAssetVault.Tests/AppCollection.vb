''' <summary>
''' Every test class joins this collection, so the tests run one at a time (the forms share one
''' UI) and the image engine is started before System.Drawing, as Program.Main does.
''' </summary>
<CollectionDefinition("App")>
Public Class AppCollection
    Implements ICollectionFixture(Of AppFixture)
End Class

Public Class AppFixture
    Public Sub New()
        MagickNativeLoader.Configure()
    End Sub
End Class
