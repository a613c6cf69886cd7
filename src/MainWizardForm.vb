''' <summary>
''' The wizard that starts when no /cm: switch is given. It shows one page at a time: the choice,
''' the export folder (import only), the ready page and the progress page, and runs the import or
''' export on the progress page.
''' </summary>
Public Class MainWizardForm

    ''' <summary>接続文字列生成ヘルパオブジェクト</summary>
    Protected _connStringBuilder As New RL3.Utilities.OleDbConnectionStringBuildHelper

#Region "Event Handlers..."

    Private Sub MainWizardForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RL3.Utilities.Logger.DebugOut("[MainWizardForm][MainWizardForm_Load]")

        ' Load sets ApplicationPath from the exe's folder and builds the connection string only
        ' once, here; DoWork later reads that stored string, so anything that moves the database
        ' after Load has to set Database and call Build again, as the test wizard does.
        SharedParameter.ApplicationPath = Utilities.AddBackslashEndsWith(Application.StartupPath, "\")
        With _connStringBuilder
            .Database = SharedParameter.GetDatabasePath & SharedParameter.DatabaseName
            .Password = SharedParameter.DatabasePassword
            .Build()
        End With

        Me.Text = SharedParameter.ApplicationTitle
        ' Every page is hidden except the choice page, which is where the wizard always starts.
        ShowPage(SelectControl1)
    End Sub

#End Region

#Region "Pages"

    ''' <summary>
    ''' 「地域情報インポート」 or 「地域情報エクスポート」, from the choice on the first page.
    ''' </summary>
    Protected ReadOnly Property ProcessName As String
        Get
            ' The same radio button also decides where NextPage and PreviousPage go and which
            ' worker class DoWork creates, so the title always matches the job that runs.
            Return If(SelectControl1.importRadioButton.Checked, "地域情報インポート", "地域情報エクスポート")
        End Get
    End Property

    Protected Sub ShowPage(ByVal page As Control)
        ' After each call exactly one of the four pages is visible; a control outside this array,
        ' or Nothing, leaves all four hidden.
        For Each control As Control In New Control() {SelectControl1, FolderControl1, ReadyControl1, ProcessControl1}
            control.Visible = control Is page
        Next
    End Sub

    ''' <summary>
    ''' 次へ / 開始 of a page.
    ''' </summary>
    Public Sub NextPage(ByVal page As Control)
        ' Routing: choice plus import goes to the folder page, and the ready page starts the job.
        ' Every other case, namely choice plus export or the folder page, goes to the ready page,
        ' so an export skips the folder page.
        If page Is SelectControl1 AndAlso SelectControl1.importRadioButton.Checked Then
            ShowPage(FolderControl1)
            FolderControl1.FirstCheck()
        ElseIf page Is ReadyControl1 Then
            ' The ready page is hidden before the worker starts, so its 開始 cannot be clicked again
            ' while the worker is busy; a second RunWorkerAsync would throw.
            ShowPage(ProcessControl1)
            processBackgroundWorker.RunWorkerAsync(FolderControl1.Path)
        Else
            ' The text is set from the current choice before the page is shown.
            ReadyControl1.PresetText(ProcessName)
            ShowPage(ReadyControl1)
        End If
    End Sub

    ''' <summary>
    ''' 戻る of a page.
    ''' </summary>
    Public Sub PreviousPage(ByVal page As Control)
        ' Back from the ready page goes to the folder page only for an import; back from anywhere
        ' else returns to the choice page.
        If page Is ReadyControl1 AndAlso SelectControl1.importRadioButton.Checked Then
            ShowPage(FolderControl1)
        Else
            ShowPage(SelectControl1)
        End If
    End Sub

#End Region

#Region "BackgroundWorker Event Handlers..."

    ''' <summary>
    ''' This runs on the worker thread. Because the choice page is hidden by then, the radio button
    ''' cannot change during the run. An exception from DoProc reaches RunWorkerCompleted as
    ''' e.Error, and Using disposes the worker object either way.
    ''' </summary>
    Private Sub processBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles processBackgroundWorker.DoWork
        RL3.Utilities.Logger.DebugOut("[MainWizardForm][processBackgroundWorker_DoWork]")

        ' The import reads its folder from e.Argument.
        If SelectControl1.importRadioButton.Checked Then
            Using imp As New Localinfo.Importer
                imp.ConnectionString = _connStringBuilder.ConnectionString
                e.Result = imp.DoProc(sender, e)
            End Using
        Else
            Using exp As New Localinfo.Exporter
                exp.ConnectionString = _connStringBuilder.ConnectionString
                e.Result = exp.DoProc(sender, e)
            End Using
        End If
    End Sub

    Private Sub processBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles processBackgroundWorker.ProgressChanged
        ' UserState carries the step's message text, which is shown as it is.
        ProcessControl1.processLabel.Text = CStr(e.UserState)

        ' Only 100 is treated as a number: it fills the bar as blocks. Any other value shows a
        ' marquee, so partial percentages are never drawn.
        If e.ProgressPercentage = 100 Then
            'ブロックへ置き換える
            ProcessControl1.ProgressBar1.Style = ProgressBarStyle.Blocks
            ProcessControl1.ProgressBar1.Value = 100
        Else
            'マーキーへ置き換える
            ProcessControl1.ProgressBar1.Style = ProgressBarStyle.Marquee
        End If
    End Sub

    Private Sub processBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles processBackgroundWorker.RunWorkerCompleted
        RL3.Utilities.Logger.DebugOut("[MainWizardForm][processBackgroundWorker_RunWorkerCompleted]")

        ' e.Error is checked first because reading e.Result after a failure rethrows the error. A
        ' False result, as after a cancel, leaves the completed label hidden.
        If e.Error IsNot Nothing Then
            RL3.Utilities.Logger.WarnOut("[MainWizardForm][processBackgroundWorker_RunWorkerCompleted]->Exception", e.Error)
            MessageBox.Show(e.Error.Message, ProcessName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf CType(e.Result, Boolean) Then
            ProcessControl1.PresetText(ProcessName)
            ProcessControl1.completedLabel.Visible = True
        End If

        ' 終了
        ProcessControl1.closeButton.Enabled = True
    End Sub

#End Region

End Class
