''' <summary>
''' Drives the wizard as a real window on an STA thread, through a subclass that repoints it at a
''' test installation after its own Load. Pages and buttons are found by control name, clicked with
''' PerformClick, and checked by which top-level controls are visible. The export test pumps the
''' message loop until the progress page's close button is enabled. It has to pump because the
''' worker's progress and completion handlers are posted back to this thread, and without that they
''' never run.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class MainWizardFormTests

    ''' <summary>
    ''' The wizard, pointed at the host after its own Load, which takes the exe's folder.
    ''' </summary>
    Private Class HostWizard
        Inherits MainWizardForm

        Private ReadOnly _host As TestHost

        Public Sub New(ByVal host As TestHost)
            _host = host
        End Sub

        ''' <summary>
        ''' MyBase.OnLoad raises Load, so the wizard first builds its string for the exe's folder.
        ''' Use then moves ApplicationPath to the host, and Build runs again. Only Database is
        ''' reset, so the password set during Load is kept.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            _host.Use()
            _connStringBuilder.Database = SharedParameter.GetDatabasePath & SharedParameter.DatabaseName
            _connStringBuilder.Build()
        End Sub
    End Class

    Private Shared Function Part(ByVal wizard As Form, ByVal page As String, ByVal name As String) As Control
        ' The control is looked up by Name one level under the named page; a missing name gives
        ' Nothing.
        Return wizard.Controls(page).Controls(name)
    End Function

    Private Shared Function VisiblePage(ByVal wizard As Form) As String
        ' Every visible top-level control is listed, so an exact match also proves that no second
        ' page is showing.
        Return String.Join(",", wizard.Controls.Cast(Of Control)().Where(Function(c) c.Visible).Select(Function(c) c.Name))
    End Function

    Private Shared Sub ChooseExport(ByVal wizard As Form)
        DirectCast(Part(wizard, "SelectControl1", "exportRadioButton"), RadioButton).Checked = True
        DirectCast(Part(wizard, "SelectControl1", "nextButton"), Button).PerformClick()
    End Sub

    <Test>
    Public Sub Pages_FollowTheChoiceAndTheButtons()
        Using host As New TestHost, wizard As New HostWizard(host)
            wizard.Show()
            Assert.That(VisiblePage(wizard), [Is].EqualTo("SelectControl1"))
            Assert.That(Part(wizard, "SelectControl1", "nextButton").Enabled, [Is].False)

            ChooseExport(wizard)
            Assert.That(VisiblePage(wizard), [Is].EqualTo("ReadyControl1"))
            ' The ready text opens with the process name in 「」, which here is the export.
            Assert.That(Part(wizard, "ReadyControl1", "readyLabel").Text, Does.StartWith("「地域情報エクスポート」"))

            DirectCast(Part(wizard, "ReadyControl1", "previousButton"), Button).PerformClick()
            Assert.That(VisiblePage(wizard), [Is].EqualTo("SelectControl1"))

            DirectCast(Part(wizard, "SelectControl1", "closeButton"), Button).PerformClick()
            ' Closing from the choice page disposes the form.
            Assert.That(wizard.IsDisposed, [Is].True)
        End Using
    End Sub

    <Test>
    Public Sub Start_ExportsOnTheProgressPageAndEndsOnItsCompletedText()
        Using host As New TestHost, wizard As New HostWizard(host)
            host.AddExampleData()
            wizard.Show()
            ChooseExport(wizard)

            DirectCast(Part(wizard, "ReadyControl1", "nextButton"), Button).PerformClick()
            Assert.That(VisiblePage(wizard), [Is].EqualTo("ProcessControl1"))
            Dim closeButton As Control = Part(wizard, "ProcessControl1", "closeButton")
            Dim limit As DateTime = DateTime.Now.AddSeconds(30)
            ' The wait lasts up to 30 seconds. DoEvents lets the posted ProgressChanged and
            ' RunWorkerCompleted handlers run, and the close button is the last thing
            ' RunWorkerCompleted enables. On a timeout the checks below fail.
            Do Until closeButton.Enabled OrElse DateTime.Now > limit
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop

            Assert.That(Part(wizard, "ProcessControl1", "completedLabel").Visible, [Is].True)
            Assert.That(Part(wizard, "ProcessControl1", "completedLabel").Text, Does.StartWith("「地域情報エクスポート」"))
            ' Only files directly in the output folder are listed, so this shows that data.xml was
            ' written there.
            Assert.That(host.Files("localinfo/output"), [Is].EqualTo({"data.xml"}))
        End Using
    End Sub

End Class
