Imports System.Collections.Concurrent
Imports DevExpress.XtraBars

''' <summary>
''' Runs test code on one UI thread with a message loop, as the program runs, and answers modal
''' dialogs the way a user would.
''' </summary>
Friend Module Ui
    Private ReadOnly _work As New BlockingCollection(Of Action)()
    Private ReadOnly _thread As Thread = StartUiThread()
    Private ReadOnly _pendingAnswers As New List(Of Windows.Forms.Timer)

    Private Function StartUiThread() As Thread
        Dim t As New Thread(Sub()
                                For Each job In _work.GetConsumingEnumerable()
                                    job()
                                Next
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    ''' <summary>Runs the action on the UI thread and rethrows what it threw.</summary>
    Friend Sub Run(action As Action)
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim()
            _work.Add(Sub()
                          Try
                              action()
                          Catch ex As Exception
                              failure = ex
                          Finally
                              ' Answers still waiting for a dialog end with the test that set them.
                              For Each timer In _pendingAnswers
                                  timer.Dispose()
                              Next
                              _pendingAnswers.Clear()
                              done.Set()
                          End Try
                      End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Pumps messages until the condition holds; fails after the timeout.</summary>
    Friend Sub WaitFor(condition As Func(Of Boolean), Optional timeoutMs As Integer = 60000, Optional what As String = "condition")
        Dim watch = Stopwatch.StartNew()
        While Not condition()
            If watch.ElapsedMilliseconds > timeoutMs Then
                Dim open = String.Join(" | ", Application.OpenForms.Cast(Of Form)().Select(Function(f) f.Text & ": " & String.Join(" ", AllControls(f).OfType(Of Label)().Select(Function(l) l.Text))))
                Throw New TimeoutException("timed out waiting for " & what & "; open forms: " & open)
            End If
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    Friend Sub Pump(ms As Integer)
        Dim watch = Stopwatch.StartNew()
        While watch.ElapsedMilliseconds < ms
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Answers the next modal form that opens (a message box, input box or dialog) with the
    ''' handler, from a timer that runs inside the modal loop.
    ''' </summary>
    Friend Sub WhenModal(handler As Action(Of Form))
        Dim known As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim timer As New Windows.Forms.Timer() With {.Interval = 50}
        _pendingAnswers.Add(timer)
        AddHandler timer.Tick, Sub()
                                   Dim modal = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not known.Contains(f) AndAlso f.Visible)
                                   If modal Is Nothing Then Return
                                   timer.Stop()
                                   _pendingAnswers.Remove(timer)
                                   timer.Dispose()
                                   handler(modal)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Presses the button of a modal form whose text matches.</summary>
    Friend Sub Press(form As Form, buttonText As String)
        Dim button = AllControls(form).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "").StartsWith(buttonText, StringComparison.OrdinalIgnoreCase))
        button.PerformClick()
    End Sub

    Friend Function AllControls(root As Control) As IEnumerable(Of Control)
        Dim result As New List(Of Control)
        For Each c As Control In root.Controls
            result.Add(c)
            result.AddRange(AllControls(c))
        Next
        Return result
    End Function

    ''' <summary>Clicks a bar item's link in the form's menus or tool bars, or the item itself for popup menus.</summary>
    Friend Sub Click(form As Form, item As BarItem)
        Dim link = AllControls(form).OfType(Of ToolStrip)().SelectMany(Function(s) AllItems(s.Items)).FirstOrDefault(Function(i) i.Tag Is item)
        If link IsNot Nothing Then link.PerformClick() Else item.PerformClick()
    End Sub

    Private Function AllItems(items As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)
        Dim result As New List(Of ToolStripItem)
        For Each i As ToolStripItem In items
            result.Add(i)
            Dim dropDown = TryCast(i, ToolStripDropDownItem)
            If dropDown IsNot Nothing Then result.AddRange(AllItems(dropDown.DropDownItems))
        Next
        Return result
    End Function
End Module

Friend Module Answers
    ''' <summary>Answers the next modal forms in turn by pressing the given buttons.</summary>
    Friend Sub AnswerModals(ParamArray buttonTexts As String())
        If buttonTexts.Length = 0 Then Return
        Ui.WhenModal(Sub(dialog)
                         AnswerModals(buttonTexts.Skip(1).ToArray())
                         Ui.Press(dialog, buttonTexts(0))
                     End Sub)
    End Sub
End Module
