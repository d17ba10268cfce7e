' Bundles a pending Boolean task with a stopwatch that measures the time since the bundle was
' created.
Imports DevExpress.XtraBars.Docking
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class MainForm
    Inherits DevExpress.XtraEditors.XtraForm

    Private NotInheritable Class LibraryRootProbe
        Public Sub New(check As Task(Of Boolean))
            Me.Check = check
            ' The clock starts here, not when the task began.
            Me.Elapsed = Stopwatch.StartNew()
        End Sub

        Public ReadOnly Property Check As Task(Of Boolean)
        Public ReadOnly Property Elapsed As Stopwatch
    End Class

End Class
