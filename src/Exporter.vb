' Exports area information to XML files, with matching icon and image files, from an OLE DB
' database, running on a BackgroundWorker. DoProc and DoProcImportBackup follow the same path:
' store the worker and its event args in fields, fill an XmlData through ReadData, set its output
' folder, write it, then run CopyFiles. CopyFiles reads the stored _worker and _event, so one of
' the two entry methods must run first. Between steps each method checks for cancellation. If
' cancellation is pending, it sets e.Cancel and returns False. Exceptions are logged and then
' rethrown to the caller.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports RL3.Utilities
Imports System.Data.OleDb

Public Class Exporter
    Implements IDisposable

    ''' <summary>
    ''' Set to True on the first Dispose call and never read otherwise.
    ''' </summary>
    Private disposedValue As Boolean

    ''' <summary>
    ''' BackgroundWorkerオブジェクト
    ''' </summary>
    ''' <remarks></remarks>
    Protected _worker As ComponentModel.BackgroundWorker = Nothing

    ''' <summary>
    ''' ドウワークイベント
    ''' </summary>
    ''' <remarks></remarks>
    Protected _event As ComponentModel.DoWorkEventArgs = Nothing

    ''' <summary>
    ''' 接続文字列
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property ConnectionString As String = String.Empty

    ''' <summary>
    ''' 地域情報データのエクスポート処理
    ''' </summary>
    ''' <param name="sender">イベント発生元オブジェクト参照
    ''' </param>
    ''' <param name="e">イベント</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2014/06/26  Localinfo B6-165対応
    ''' </history>
    Public Function DoProc(sender As Object, e As ComponentModel.DoWorkEventArgs) As Boolean
        Logger.DebugOut("[Exporter][DoProc]")
        Try
            Try
                ' DirectCast throws if sender is not a BackgroundWorker. The worker and args are
                ' kept in fields so that CopyFiles can check cancellation.
                _worker = DirectCast(sender, ComponentModel.BackgroundWorker)
                _event = e

                ' ログ項目クリア（期待セット）
                dreamLog.FunctionArg01 = "地域情報エクスポート" ' アクション名
                ' The Finally block writes a matching end entry that reuses this action name. Each
                ' run therefore logs a start/end pair, whether it succeeds, is cancelled or fails.
                dreamLog.FunctionArg02 = "開始" ' 処理区分              
                dreamLog.Write()

                If _worker.CancellationPending = True Then
                    _event.Cancel = True
                    Return False
                End If

                ' エクスポート先決定
                Dim directory As String = SharedParameter.GetLocalinfoOutputPath("")

                ' Using disposes the XmlData on every exit from this block, including the early
                ' cancellation returns and thrown exceptions.
                Using xml As New XmlData
                    ' メッセージ
                    _worker.ReportProgress(0, "地域情報データ出力を準備しています．．．")
                    ' フォルダのクリア
                    SharedProcess.CleanFolder(directory)

                    ' xmlデータの作成
                    If ReadData(xml) = False Then
                        ' The output folder has already been cleaned at this point, so any exit
                        ' from here on leaves it emptied.
                        Return False
                    End If

                    xml.FilePath = directory

                    ' データがなければ終了
                    If xml.HasData() = False Then
                        ' Throwing instead of returning False sends this case through the Catch
                        ' below, which reports an error message at 100 percent and logs before
                        ' rethrowing.
                        Throw New System.Exception("地域情報および地域情報分類データが０件だったため処理を中止しました。")
                    End If

                    If _worker.CancellationPending = True Then
                        _event.Cancel = True
                        Return False
                    End If

                    ' Each sleep blocks the worker thread for 500 ms. A successful run adds 1.5 s
                    ' in total.
                    System.Threading.Thread.Sleep(500)

                    ' XMLファイル出力
                    _worker.ReportProgress(0, "地域情報データを出力しています．．．")
                    If xml.Write() = False Then
                        Return False
                    End If

                    If _worker.CancellationPending = True Then
                        _event.Cancel = True
                        Return False
                    End If

                    ' The subfolder names are joined by plain string concatenation, so any path
                    ' separator must already be part of the directory or the folder constants.
                    Dim iconDirecotry As String = directory + SharedParameter.LocalIconFolder
                    Dim imageDirecotry As String = directory + SharedParameter.LocalImageFolder

                    ' ファイルコピー
                    CopyFiles(xml, iconDirecotry, imageDirecotry)

                    System.Threading.Thread.Sleep(500)

                    _worker.ReportProgress(100, "地域情報データ出力が完了しました．．．")

                    System.Threading.Thread.Sleep(500)
                End Using

                Return True
            Catch exp As System.Exception
                ' Failures also report 100 percent, so only the message text tells an error apart
                ' from completion.
                _worker.ReportProgress(100, "エラーが発生しました．．．")
                System.Threading.Thread.Sleep(500)

                Logger.WarnOut("[Exporter][DoProc]->Exception", exp)
                Throw exp
            End Try
        Finally
            ' ログ項目クリア（期待セット）
            dreamLog.FunctionArg02 = "終了" ' 処理区分
            ' Runs on success, on cancellation and on exception alike.
            dreamLog.Write()
        End Try
    End Function

    ''' <summary>
    ''' 地域情報マスタのバックアップを作成する
    ''' </summary>
    ''' <param name="sender">イベント発生元オブジェクト参照</param>
    ''' <param name="e">イベント</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2014/06/26  Localinfo B6-165対応
    ''' </history>
    Public Overridable Function DoProcImportBackup(sender As Object, e As ComponentModel.DoWorkEventArgs) As Boolean
        ' Same read, write and copy sequence as DoProc, but aimed at the backup path. It skips
        ' folder cleaning, progress reports, sleeps, the empty-data check and start/end logging.
        Logger.DebugOut("[Exporter][DoProcImportBackup]")
        Try
            Try
                _worker = DirectCast(sender, ComponentModel.BackgroundWorker)
                _event = e

                If _worker.CancellationPending = True Then
                    _event.Cancel = True
                    Return False
                End If

                ' エクスポート先決定
                Dim directory As String = SharedParameter.GetLocalinfoBackupPath("")

                Using xml As New XmlData
                    ' xmlデータの作成
                    If ReadData(xml) = False Then
                        Return False
                    End If

                    xml.FilePath = directory

                    If _worker.CancellationPending = True Then
                        _event.Cancel = True
                        Return False
                    End If

                    ' XMLファイル出力
                    If xml.Write() = False Then
                        Return False
                    End If

                    ' The backup subfolders mirror the sources CopyFiles reads from, the HTML
                    ' option path for icons and the HTML map path for images, so the backup keeps
                    ' that layout.
                    Dim htmloptDirecotry As String = directory + SharedParameter.HtmlOptionFolder
                    Dim htmlmapDirecotry As String = directory + SharedParameter.HtmlMapFolder

                    ' ファイルコピー
                    CopyFiles(xml, htmloptDirecotry, htmlmapDirecotry)
                End Using

                Return True
            Catch exp As System.Exception
                Logger.WarnOut("[Exporter][DoProcImportBackup]->Exception", exp)
                Throw exp
            End Try
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Xml出力用のデータ作成
    ''' </summary>
    ''' <param name="xml">XML用データテーブル</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Public Function ReadData(ByRef xml As XmlData) As Boolean
        Logger.DebugOut("[Exporter][ReadData]")
        Try
            Using connection As New OleDbConnection(Me.ConnectionString)
                connection.Open()
                ' SelectQuery runs against the connection assigned here, so the assignment must
                ' come before both queries.
                OleDbDataHelper.Connection = connection

                ' The flag value is concatenated into the SQL as text. For example, a
                ' LocalinfoNumber of 2 yields the clause 切替フラグ=2.
                xml.CategoryData = OleDbDataHelper.SelectQuery("SELECT * FROM ランクマスタ WHERE 切替フラグ=" + SharedParameter.LocalinfoNumber.ToString)
                ' Only rows whose 物件ID is 0 are exported as area information.
                xml.LocalinfoData = OleDbDataHelper.SelectQuery("SELECT * FROM 緯度経度マスタ WHERE 物件ID=0")

                connection.Close()
            End Using

            ' Returns True or throws, so callers see False only from their own checks.
            Return True
        Catch exp As System.Exception
            Logger.WarnOut("[Exporter][ReadData]->Exception", exp)
            Throw exp
        End Try
    End Function

    ''' <summary>
    ''' 地域情報関連ファイルのコピー
    ''' </summary>
    ''' <param name="xml">XML用データテーブル</param>
    ''' <param name="icopath">コピーしたアイコンファイルの保存先パス</param>
    ''' <param name="imgpath">コピーしたイメージファイルの保存先パス</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Protected Function CopyFiles(ByRef xml As XmlData, icopath As String, imgpath As String) As Boolean

        Logger.DebugOut("[Exporter][CopyFiles]")
        ' Returns False only when both tables are Nothing.
        If xml.CategoryData Is Nothing AndAlso xml.LocalinfoData Is Nothing Then
            Return False
        End If

        ' 中断チェック
        If _worker.CancellationPending = True Then
            ' Cancellation here sets e.Cancel before any file is copied.
            _event.Cancel = True
            Return False
        End If

        Try
            For Each row As DataRow In xml.CategoryData.Rows
                ' Val reads the leading number of the text, and one is added. 番号 "3" gives 4, so
                ' "point4" is searched for. Non-numeric or empty text gives Val 0, so "point1" is
                ' searched for.
                Dim no As Integer = CInt(Val(row("番号").ToString) + 1)
                Dim srcpath As String = SharedProcess.FindFile(SharedParameter.GetHtmlOptionPath(), SharedParameter.IconRegexPattern, "point" + no.ToString)
                ' An empty result from FindFile means no matching file, and that row is skipped
                ' without error.
                If srcpath <> String.Empty Then
                    ' The copy keeps the source file name, extension included.
                    Dim dstpath As String = icopath + Path.GetFileName(srcpath)
                    SharedProcess.CopyFile(srcpath, dstpath)
                End If
            Next

            For Each row As DataRow In xml.LocalinfoData.Rows
                ' Image files are matched by the row's ID text under the HTML map path.
                Dim srcpath As String = SharedProcess.FindFile(SharedParameter.GetHtmlMapPath(), SharedParameter.ImageRegexPattern, row("ID").ToString)
                If srcpath <> String.Empty Then
                    Dim dstpath As String = imgpath + Path.GetFileName(srcpath)
                    SharedProcess.CopyFile(srcpath, dstpath)
                End If
            Next
            Return True
        Catch exp As System.Exception
            Logger.WarnOut("[Exporter][CopyFiles]->Exception", exp)
            Throw exp
        End Try
    End Function
#Region "IDisposable Support"

    ''' <summary>
    ''' リソース解放
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The connection in ReadData is closed by its own Using block, so disposing only sets the
        ' flag.
        If (Not Me.disposedValue) Then
        End If

        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' リソース解放
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
        Dispose(True)
        ' No finalizer is declared in this class, so this call matters only if a derived class
        ' adds one.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
