Imports System.Collections.ObjectModel

<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class MainCmdFormTests

    ''' <summary>
    ''' Starts MainCmdForm as /cm:imp does, answers each dialog that it opens with the next of
    ''' answers, and gives the exit code that it leaves once it has closed.
    ''' </summary>
    Private Shared Function ImportExitCode(ByVal ParamArray answers() As DialogResult) As Integer
        CommandSwitch.SetArgs(New ReadOnlyCollection(Of String)({"/cm:imp"}))
        Dim pending As New Queue(Of DialogResult)(answers)
        Using form As New MainCmdForm, answerer As New Timer With {.Interval = 200}
            AddHandler answerer.Tick, Sub()
                                          Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                          If dialog IsNot Nothing AndAlso pending.Count > 0 Then dialog.DialogResult = pending.Dequeue()
                                      End Sub
            answerer.Start()
            Environment.ExitCode = 0
            Try
                form.Show()
                Assert.That(form.IsDisposed, [Is].True)
                Return Environment.ExitCode
            Finally
                Environment.ExitCode = 0
            End Try
        End Using
    End Function

    <Test>
    Public Sub Import_EndsWithExitCode1WhenTheUserDeclinesOrCancelsTheFolder()
        Assert.That(ImportExitCode(DialogResult.No), [Is].EqualTo(1))
        Assert.That(ImportExitCode(DialogResult.Yes, DialogResult.Cancel), [Is].EqualTo(1))
    End Sub

End Class
