' Runs an import or export of 地域情報 data on a BackgroundWorker, chosen by CommandSwitch.CtlMode,
' and ends the process with an exit code. Load builds a shared OLE DB connection string from
' SharedParameter. For import, it then asks the user to confirm, gets a folder through
' GetImportPath and passes that path to importBackgroundWorker. Export starts its worker at once.
' Each DoWork hands the connection string to an Importer or Exporter and stores DoProc's Boolean
' as the result; ProgressChanged updates the label and bar on the UI thread, and
' RunWorkerCompleted reports the outcome and closes through CloseRequest. WndProc and CreateParams
' stop the user from closing the window, so it closes only through these code paths.
Imports System.ComponentModel

Public Class MainCmdForm
    Inherits RL3.Windows.Forms.BaseForm

    ''' <summary>最終的な SystemShutdownイベントを捕捉するためのパラメータ</summary>
    Private Shared WM_QUERYENDSESSION As Integer = &H11
    ''' <summary>最終的な SystemShutdownイベントを捕捉するためのパラメータ</summary>
    Private Shared WM_CLOSE As Integer = &H10
    ''' <summary>最終的な SystemShutdownイベントを捕捉するためのパラメータ</summary>
    Private Shared WM_ENDSESSION As Integer = &H16

    ''' <summary>フォームの閉じるボタンを処理するためのパラメータ</summary>
    Private Shared WM_SYSCOMMAND As Integer = &H112
    ''' <summary>フォームの閉じるボタンを処理するためのパラメータ</summary>
    Private Shared SC_CLOSE As Integer = &HF060

    ''' <summary>システム終了時にTrue</summary>
    Private Shared _systemShutdown As Boolean = False

    ''' <summary>接続文字列生成ヘルパオブジェクト</summary>
    Protected Shared _connStringBuilder As RL3.Utilities.OleDbConnectionStringBuildHelper = Nothing

    ''' <summary>
    ''' 最終的な SystemShutdownイベントを捕捉するためのOverride.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Only SC_CLOSE returns early; every other message, including the logged ones, still
        ' reaches the base WndProc at the end.
        Select Case m.Msg
            Case WM_QUERYENDSESSION
                RL3.Utilities.Logger.DebugOut("[MainForm]WM_QUERYENDSESSION")
                ' The flag is Shared, so it is set for the class as a whole, not for this instance
                ' only.
                _systemShutdown = True

            Case WM_ENDSESSION
                RL3.Utilities.Logger.DebugOut("[MainForm]WM_ENDSESSION")

            Case WM_SYSCOMMAND
                'フォーム右上の×ボタンで閉じられたとき最小化する
                If m.WParam.ToInt32() = SC_CLOSE Then
                    RL3.Utilities.Logger.DebugOut("[MainForm]SC_CLOSE")
                    ' Clicking the title-bar close button or pressing Alt+F4 arrives here as
                    ' SC_CLOSE. Minimizing and leaving without calling the base WndProc keeps the
                    ' form open while a worker may still be running.
                    Me.WindowState = FormWindowState.Minimized
                    Exit Sub
                End If

            ' Me.Close sends WM_CLOSE directly, not SC_CLOSE, so the code's own closes pass
            ' through here to the base handler and succeed.
            Case WM_CLOSE
                RL3.Utilities.Logger.DebugOut("[MainForm]WM_CLOSE")

            Case Else
        End Select
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' [MainForm]
    ''' クラススタイルの設定
    ''' 閉じるボタンの無効化
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        <Security.Permissions.SecurityPermissionAttribute(Security.Permissions.SecurityAction.LinkDemand, UnmanagedCode:=True)> _
        Get
            '親クラスのCreateParamsの値を変更
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            ' The CS_NOCLOSE class style greys out the close button. Together with the SC_CLOSE
            ' handling in WndProc, the user cannot close the form while it is working.
            Const CS_NOCLOSE As Int32 = &H200
            cp.ClassStyle = cp.ClassStyle Or CS_NOCLOSE
            Return cp
        End Get
    End Property

#Region "Event Handlers..."

    ''' <summary>
    ''' [MainForm]
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RL3.Utilities.Logger.DebugOut("[MainForm][MainForm_Load]")

        Try
            ' ApplicationPath goes through the same AddBackslashEndsWith call as the folder chosen
            ' in GetImportPath, so the two strings can be compared directly.
            SharedParameter.ApplicationPath = Utilities.AddBackslashEndsWith(Application.StartupPath, "\")
            '接続文字列ヘルパを設定.
            If _connStringBuilder Is Nothing Then
                ' The builder is Shared: it is created only once, and its Database and Password
                ' are overwritten on each load before Build.
                _connStringBuilder = New RL3.Utilities.OleDbConnectionStringBuildHelper
            End If

            With _connStringBuilder
                .Database = SharedParameter.GetDatabasePath & SharedParameter.DatabaseName
                .Password = SharedParameter.DatabasePassword
                '生成
                .Build()
            End With

            'タイトルバー
            Me.Opacity = 0
            ' Opacity is already 0 at this point, so the form stays invisible behind the
            ' confirmation and folder dialogs. It is raised only just before a worker starts.
            Me.Text = SharedParameter.ApplicationTitle

            ' If CtlMode matches neither key, no worker starts and the form stays at opacity 0.
            Select Case CommandSwitch.CtlMode
                Case SharedParameter.KeyImport
                    ' インポート
                    Dim mes As String = "同期データとして出力された地域情報データをインポートします。" & vbCrLf & vbCrLf & _
                                        "この操作を行っている＠dreamで登録した地域情報データは、バックアップ後に破棄され、同期用の地域情報データに全て置き換わります。" & vbCrLf & _
                                        "作業は全てのPC上＠dreamを終了した状態で行ってください。" & vbCrLf & vbCrLf & _
                                        "操作を続行しますか？"
                    ' The message warns that this PC's 地域情報 data will be backed up and replaced,
                    ' and that every PC must have ＠dream closed first.
                    Dim ans As DialogResult = MessageBox.Show(mes, _
                                                              "地域情報インポート", _
                                                              MessageBoxButtons.YesNo, _
                                                              MessageBoxIcon.Question, _
                                                              MessageBoxDefaultButton.Button2)
                    ' Button2 makes No the default, so Enter does not start the import. Declining
                    ' ends with exit code 1, as a cancel.
                    If ans = DialogResult.No Then
                        Environment.ExitCode = 1
                        Me.Close()
                        Exit Sub
                    End If

                    ' インポートを行うフォルダを取得する.
                    Dim importPath As String = GetImportPath()
                    ' An empty path means the user cancelled or the XML file could not be read.
                    ' Both close the form with exit code 1.
                    If importPath = String.Empty Then
                        Environment.ExitCode = 1
                        Me.Close()
                        Exit Sub
                    End If

                    ' フォーム表示.
                    Me.Opacity = 100
                    ' The form is shown only after the user has passed both the confirmation
                    ' prompt and the folder selection.
                    Me.Show()

                    'バックグラウンド処理開始.
                    importBackgroundWorker.RunWorkerAsync(importPath)

                ' Export asks no question and starts as soon as the form is shown.
                Case SharedParameter.KeyExport
                    ' エクスポート

                    ' フォーム表示.
                    Me.Opacity = 100
                    Me.Show()

                    'バックグラウンド処理開始.
                    exportBackgroundWorker.RunWorkerAsync()

            End Select

        Catch ex As Exception
            ' This also catches exceptions rethrown by GetImportPath. Any setup or prompt failure
            ' is shown to the user and ends with exit code 1.
            RL3.Utilities.Logger.WarnOut("[MainForm][MainForm_Load]->Exception", ex)
            MessageBox.Show(ex.Message, "起動エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Environment.ExitCode = 1
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' インポートを行うフォルダを取得する.
    ''' </summary>
    ''' <returns>インポートを行うフォルダのフルパス</returns>
    Protected Function GetImportPath() As String

        ' The first dialog opens at Program Files (x86). After that, each retry opens at the
        ' previously chosen folder, because initialDir is reassigned after each selection.
        Dim initialDir As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)

        Try
            ' The loop repeats until a folder is accepted (Exit Do) or the user aborts (Return
            ' String.Empty).
            Do
                ' インポートを行うフォルダを取得する.
                With FolderBrowserDialog1
                    .Description = "地域情報データを出力した＠dreamフォルダを指定してください。" & vbCrLf & vbCrLf & _
                                   "　例） C:\Program Files\AllaDex\@dreamprogre\C5など"
                    .ShowNewFolderButton = False
                    .SelectedPath = initialDir
                    If .ShowDialog() = DialogResult.Cancel Then
                        Return String.Empty
                    Else
                        ' The chosen folder is normalized here so that the same-folder comparison
                        ' below works and the returned path ends the same way as ApplicationPath.
                        initialDir = Utilities.AddBackslashEndsWith(.SelectedPath, "\")
                    End If
                End With

                ' 指定されたフォルダに進捗管理ファイルが無ければ、インポート対象では無いと判断する.
                If Not System.IO.File.Exists(SharedParameter.GetLocalinfoOutputPath(initialDir) & SharedParameter.XmlFileName) Then
                    ' A folder without the progress XML file is rejected with a warning, and the
                    ' dialog opens again at that folder.
                    MessageBox.Show("指定された場所には同期用として出力された地域情報データが存在しません。", "データ読み取りエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Continue Do
                End If

                ' 読み取り
                Dim mes As String = String.Empty
                Dim ans As DialogResult = DialogResult.None
                Dim applicationName As String = String.Empty
                Dim version As String = String.Empty
                Dim exportDateTime As String = String.Empty
                ' A failed Read aborts the whole import, unlike a missing file, which only leads
                ' to another prompt. The Using block disposes the XmlData either way.
                Using xmlFile As New Localinfo.XmlData
                    xmlFile.FilePath = SharedParameter.GetLocalinfoOutputPath(initialDir)
                    If Not xmlFile.Read() Then
                        Return String.Empty 'エラーになった場合は処理を中止する.
                    End If
                    ' These three values are used only in the warning text for the same-folder
                    ' case.
                    applicationName = xmlFile.SymbolString
                    version = xmlFile.NumberString
                    exportDateTime = xmlFile.DatetimeString
                End Using

                ' 指定されたフォルダが、カレントディレクトリと同じ場所の場合は、出力場所を間違わないよう注意する.
                If String.Compare(initialDir, SharedParameter.ApplicationPath, True) = 0 Then
                    mes = "指定された場所に存在する地域情報データは、この版で出力されたデータの可能性があります。" & vbCrLf & vbCrLf & _
                          "データ出力元：" & SharedParameter.GetApplicationName(applicationName, version) & vbCrLf & _
                          "作成日時：" & exportDateTime & vbCrLf & vbCrLf & _
                          "操作を続行すると、このデータを出力後に追加していた地域情報は消えてしまう恐れがあります。" & vbCrLf & vbCrLf & _
                          "操作を続行しますか？"
                    ' The default button is No. Yes accepts the folder, and No reports the abort
                    ' and returns empty. Cancel matches neither branch, so the loop opens the
                    ' folder dialog again.
                    ans = MessageBox.Show(mes, _
                                          "地域情報インポート", _
                                          MessageBoxButtons.YesNoCancel, _
                                          MessageBoxIcon.Question, _
                                          MessageBoxDefaultButton.Button2)
                    If ans = DialogResult.Yes Then
                        Exit Do
                    ElseIf ans = DialogResult.No Then
                        MessageBox.Show("処理を中止しました。", "地域情報インポート", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return String.Empty 'ユーザー操作キャンセル
                    End If
                Else
                    ' A folder other than the application's own is accepted without a further
                    ' prompt.
                    Exit Do
                End If
            Loop

            ' The returned path ends as normalized above. It becomes the worker's argument in
            ' MainForm_Load.
            Return initialDir

        Catch ex As Exception
            RL3.Utilities.Logger.WarnOut("[MainForm][MainForm_Load]->Exception", ex)
            ' The exception is rethrown to MainForm_Load's Catch, which shows it and sets exit
            ' code 1.
            Throw ex
        End Try

    End Function

    ''' <summary>クローズをリクエストする.</summary>
    ''' <remarks>
    ''' BackgroundWorker終了時にフォームをクローズするためのもの.
    ''' </remarks>
    Protected Sub CloseRequest()
        RL3.Utilities.Logger.DebugOut("[CloseRequest]")

        ' This ends in WM_CLOSE, which WndProc passes to the base handler, so the close is not
        ' blocked the way the title-bar button is.
        Me.Close()
    End Sub

#Region "Import. BackgroundWorker Event Handlers..."
    Private Sub importBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles importBackgroundWorker.DoWork
        RL3.Utilities.Logger.DebugOut("[MainForm][importBackgroundWorker_DoWork]")

        ' This check runs once, before any work starts. A pending cancellation marks the run as
        ' cancelled, and RunWorkerCompleted turns that into exit code 1.
        If DirectCast(sender, BackgroundWorker).CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If

        ' The Using block disposes the Importer whether DoProc returns or throws.
        Using imp As New Localinfo.Importer
            Try
                ' DoProc's Boolean result becomes e.Result. An exception is logged and passed on
                ' to RunWorkerCompleted as e.Error, which reports it and closes the form.
                imp.ConnectionString = _connStringBuilder.ConnectionString

                ' インポート処理開始
                e.Result = imp.DoProc(sender, e)

            Catch ex As Exception
                RL3.Utilities.Logger.WarnOut("[MainForm][importBackgroundWorker_DoWork]->Exception", ex)
                Throw ex
            End Try
        End Using

    End Sub

    Private Sub importBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles importBackgroundWorker.ProgressChanged
        RL3.Utilities.Logger.DebugOut("[MainForm][importBackgroundWorker_ProgressChanged]")

        ' The label shows whatever text DoProc passes as the user state in its progress reports.
        Me.Label1.Text = CStr(e.UserState)

        ' Only exactly 100 shows a full solid bar. Any other percentage, for example 40, switches
        ' to marquee, so partial progress is never shown in proportion.
        If e.ProgressPercentage = 100 Then
            'ブロックへ置き換える
            Me.ProgressBar1.Style = ProgressBarStyle.Blocks
            Me.ProgressBar1.Value = 100
        Else
            'マーキーへ置き換える
            Me.ProgressBar1.Style = ProgressBarStyle.Marquee
        End If

    End Sub

    Private Sub importBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles importBackgroundWorker.RunWorkerCompleted
        RL3.Utilities.Logger.DebugOut("[MainForm][importBackgroundWorker_RunWorkerCompleted]")

        ' ユーザー操作でキャンセルされているかチェックする.
        If e.Cancelled Then
            ' Cancelled and Error are checked before Result because reading Result throws when the
            ' work was cancelled or failed.
            Environment.ExitCode = 1
            Me.Invoke(New MethodInvoker(AddressOf CloseRequest))
            Exit Sub
        End If

        ' 例外をチェックする.
        If e.Error IsNot Nothing Then
            RL3.Utilities.Logger.WarnOut("[MainForm][importBackgroundWorker_RunWorkerCompleted]->Exception", e.Error)
            MessageBox.Show(e.Error.Message, "地域情報インポート", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Environment.ExitCode = 1
            Me.Invoke(New MethodInvoker(AddressOf CloseRequest))
            Exit Sub
        End If

        ' 処理結果成否をチェック
        If Not CType(e.Result, Boolean) Then
            ' DoProc returned False without throwing. This is reported as a failure with exit code
            ' 1.
            MessageBox.Show("地域情報データのインポートに失敗しました。", "地域情報エクスポート", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Environment.ExitCode = 1
            Me.Invoke(New MethodInvoker(AddressOf CloseRequest))
            Exit Sub
        End If

        ' 完了.
        MessageBox.Show("地域情報データをインポートしました。", "地域情報インポート", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Exit code 0 is set only on this path, after the user dismisses the success message.
        Environment.ExitCode = 0

        Me.Invoke(New MethodInvoker(AddressOf CloseRequest))

    End Sub
#End Region

#Region "Export. BackgroundWorker Event Handlers..."
    Private Sub exportBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles exportBackgroundWorker.DoWork
        RL3.Utilities.Logger.DebugOut("[MainForm][exportBackgroundWorker_DoWork]")

        ' Same early cancellation check as the import worker, with the same outcome in
        ' RunWorkerCompleted.
        If DirectCast(sender, BackgroundWorker).CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If

        ' The Exporter needs no argument from RunWorkerAsync; everything it gets comes from the
        ' shared connection string.
        Using exp As New Localinfo.Exporter
            Try
                ' The connection string is the one built in MainForm_Load, so that load must run
                ' before this worker starts.
                exp.ConnectionString = _connStringBuilder.ConnectionString
                ' エクスポート処理開始
                e.Result = exp.DoProc(sender, e)
            Catch ex As Exception
                RL3.Utilities.Logger.WarnOut("[MainForm][exportBackgroundWorker_DoWork]->Exception", ex)
                Throw ex
            End Try
        End Using

    End Sub

    Private Sub exportBackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles exportBackgroundWorker.ProgressChanged
        RL3.Utilities.Logger.DebugOut("[MainForm][exportBackgroundWorker_ProgressChanged]")

        ' Pending window messages are pumped before the label and bar are updated.
        Application.DoEvents()

        Me.Label1.Text = CStr(e.UserState)

        If e.ProgressPercentage = 100 Then
            'ブロックへ置き換える
            Me.ProgressBar1.Style = ProgressBarStyle.Blocks
            Me.ProgressBar1.Value = 100
        Else
            'マーキーへ置き換える
            Me.ProgressBar1.Style = ProgressBarStyle.Marquee
        End If

    End Sub

    Private Sub exportBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles exportBackgroundWorker.RunWorkerCompleted
        RL3.Utilities.Logger.DebugOut("[MainForm][exportBackgroundWorker_RunWorkerCompleted]")

        ' Unlike the import handler, export fills the bar before checking the outcome, so it shows
        ' full even on cancel or failure.
        Me.ProgressBar1.Style = ProgressBarStyle.Blocks
        Me.ProgressBar1.Value = 100

        ' ユーザー操作でキャンセルされているかチェックする.
        If e.Cancelled Then
            Environment.ExitCode = 1
            Me.Invoke(New MethodInvoker(AddressOf CloseRequest))
            Exit Sub
        End If

        ' 例外をチェックする.
        If e.Error IsNot Nothing Then
            ' The exception thrown in DoWork arrives here as e.Error and is shown with its own
            ' message.
            RL3.Utilities.Logger.WarnOut("[MainForm][exportBackgroundWorker_RunWorkerCompleted]->Exception", e.Error)
            MessageBox.Show(e.Error.Message, "地域情報エクスポート", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Environment.ExitCode = 1
            Me.Invoke(New MethodInvoker(AddressOf CloseRequest))
            Exit Sub
        End If

        ' 処理結果成否をチェック
        If Not CType(e.Result, Boolean) Then
            ' A False result from DoProc gets a failure message and exit code 1.
            MessageBox.Show("地域情報データのエクスポートに失敗しました。", "地域情報エクスポート", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Environment.ExitCode = 1
            Me.Invoke(New MethodInvoker(AddressOf CloseRequest))
            Exit Sub
        End If

        ' 完了.
        MessageBox.Show("地域情報データをエクスポートしました。", "地域情報エクスポート", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Exit code 0 is set only after a True result, once the success message has been
        ' dismissed.
        Environment.ExitCode = 0

        Me.Invoke(New MethodInvoker(AddressOf CloseRequest))

    End Sub
#End Region

#End Region

End Class
