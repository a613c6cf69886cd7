' Imports a regional-information export into the local database and the HTML output folders. It
' runs on a BackgroundWorker: DoProc stores the worker and its DoWorkEventArgs in _worker and
' _event so that every step can report progress and honor cancellation. DoProc first backs up the
' database and the export data, then reads the XML and adds a NewID column. It then moves the
' existing icon and map images aside under an "@@@" prefix and deletes and re-inserts the rows
' inside one OleDb transaction. New image files are copied in and their paths are listed in
' _copiedFiles. On commit the "@@@" files are deleted; on failure the copies are deleted and the
' "@@@" files are renamed back.
Imports System.IO.Path
Imports System.Text.RegularExpressions
Imports RL3.Utilities

Public Class Importer
    Implements IDisposable

#Region " --- 変数宣言 --- "
    ' IDisposable
    Private disposedValue As Boolean
#End Region

#Region " --- 共有変数 --- "
    ' ファイルインポート状況通知用
    Protected _worker As System.ComponentModel.BackgroundWorker = Nothing
    ''' <summary>
    ''' DoProc sets _worker and _event, and BackupFiles, MakeRollbackFiles and CopyFiles read them,
    ''' so those methods must only run after DoProc has stored both.
    ''' </summary>
    Protected _event As System.ComponentModel.DoWorkEventArgs = Nothing
    ' バックアップ用
    Protected _copiedFiles As List(Of String) = Nothing
#End Region

#Region " --- デストラクタ --- "
    ''' <summary>
    ''' デストラクタ
    ''' </summary>
    ''' <param name="disposing"></param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes repeat Dispose calls skip the release section.
        If Me.disposedValue = False Then
            If disposing Then
                ' マネージリソースの解放

            End If
            ' アンマネージリソースの解放

        End If
        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' デストラクタ（破棄可能なパターン）
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        ' Dispose(True) has already run, so the runtime is told not to finalize this instance.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region " --- プロパティ --- "
    ''' <summary>
    ''' コネクションストリング
    ''' </summary>
    Public Overridable Property ConnectionString As String = String.Empty
#End Region

#Region " --- メイン処理 --- "
    ''' <summary>
    ''' メイン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <returns>
    ''' True  : 正常終了
    ''' False : エラー終了
    ''' </returns>
    Public Function DoProc(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) As Boolean
        Logger.DebugOut("[Importer][DoProc]")
        Try
            Dim folderName As String ' XMLデータのバックアップ用フォルダ名

            ' DirectCast requires sender to be a BackgroundWorker; any other type throws
            ' InvalidCastException, which the outer Catch logs and rethrows.
            Me._worker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
            Me._event = e

            ' Writes a start entry to the operation log; the Finally block writes the matching end
            ' entry on every exit path, including the early cancellation returns.
            dreamLog.FunctionArg01 = "地域情報インポート"
            dreamLog.FunctionArg02 = "開始"
            dreamLog.Write()

            ' 中止チェック
            If Me._worker.CancellationPending = True Then
                ' Setting Cancel before returning False lets the worker's completion report the
                ' run as cancelled rather than as failed.
                Me._event.Cancel = True
                Return False
            End If

            ' CStr turns a Nothing argument into an empty string, which makes
            ' GetLocalinfoOutputPath resolve under ApplicationPath instead of a chosen folder.
            folderName = CStr(Me._event.Argument)

            ' XMLデータを読み込む
            Using xml As New XmlData
                ' The backup runs before the next cancellation check, so even a run cancelled
                ' right after it leaves a fresh copy of the database file and the export data.
                Me._worker.ReportProgress(0, "バックアップデータを作成中です．．．")

                ' Exportデータをバックアップする
                Me.BackupFiles()

                ' 中止チェック
                If Me._worker.CancellationPending = True Then
                    Me._event.Cancel = True
                    Return False
                End If

                Threading.Thread.Sleep(500)
                Me._worker.ReportProgress(0, "地域情報データ取り込みを準備しています．．．")

                ' The XML is read from the localinfo\output\ folder under the chosen folder;
                ' GetLocalinfoOutputPath throws ArgumentException if that folder does not exist.
                xml.FilePath = SharedParameter.GetLocalinfoOutputPath(folderName)
                ' A failed read returns False before any row or file has been changed; only the
                ' backup has been made.
                If xml.Read() = False Then
                    Return False
                End If
                ' 新しい連番を追加する
                Me.AddColumnNewId(xml.LocalinfoData)

                ' 中止チェック
                If Me._worker.CancellationPending = True Then
                    Me._event.Cancel = True
                    Return False
                End If

                Threading.Thread.Sleep(500)
                Me._worker.ReportProgress(0, "地域情報データを取り込み中です．．．")

                ' データベース更新
                Using conn As New OleDb.OleDbConnection(Me.ConnectionString)
                    Dim tran As OleDb.OleDbTransaction = Nothing
                    ' True only while the transaction is open and uncommitted, so the catch rolls
                    ' back only a live transaction. If the renames, Open or BeginTransaction fail,
                    ' only the file restore runs.
                    Dim blnHasTran As Boolean = False

                    ' The inner Catch restores the files and rolls back the live transaction, then
                    ' rethrows so the outer Catch and the Finally still run.
                    Try
                        ' ロールバック用のファイルを避難
                        ' False means cancelled before anything was renamed.
                        If Me.MakeRollbackFiles() = False Then
                            Return False
                        End If

                        ' This connection opens only after MakeRollbackFiles has read the old rows
                        ' on its own connection, so the renamed files match the data about to be
                        ' deleted.
                        conn.Open()
                        tran = conn.BeginTransaction
                        blnHasTran = True

                        ' 削除
                        Me.CleanData(xml, conn, tran)

                        ' 新規登録
                        Me.WriteData(xml, conn, tran)

                        ' データの確認
                        For Each countRow As DataRow In xml.LocalinfoData.Rows
                            ' NewID now holds the identity value that WriteData stored for each
                            ' inserted row; CopyFiles names the map images by it.
                            Logger.DebugOut("ID=" + countRow("ID").ToString + ", NewID=" + countRow("NewID").ToString)
                        Next

                        ' ファイルのコピー
                        ' False means cancelled before any file was copied.
                        If Me.CopyFiles(xml) = False Then
                            ' CopyFiles returns False before copying anything, so the rows are
                            ' rolled back and only the renamed backups need restoring.
                            tran.Rollback()
                            Me.RollbackFiles()
                            Return False
                        End If

                        ' コミット
                        tran.Commit()
                        blnHasTran = False

                    Catch ex As Exception
                        If blnHasTran = True Then
                            ' ロールバック
                            tran.Rollback()
                        End If
                        ' 異常になれば、ロールバック
                        Me.RollbackFiles()

                        Logger.WarnOut("[Importer][DoProc]->Exception", ex)
                        Throw ex
                    End Try

                    ' 異常がなければ、コミット対象にする
                    ' Outside the try: once the rows are committed, a failure here must not
                    ' restore the old files.
                    Me.CommitFiles()

                    conn.Close()
                End Using

                Threading.Thread.Sleep(500)
                ' Progress 100 is reported only after CommitFiles has removed the "@@@" backups.
                Me._worker.ReportProgress(100, "地域情報データ取り込みが完了しました．．．")
                Threading.Thread.Sleep(500)

            End Using

            Return True
        Catch ex As Exception
            ' Catches every exception, including the rethrow from the inner Catch, so a failure
            ' inside the transaction is logged twice.
            Logger.WarnOut("[Importer][DoProc]->Exception", ex)
            Throw ex
        Finally
            ' Runs on every exit, writing the end log entry and dropping _copiedFiles so the next
            ' run starts with no recorded copies.
            dreamLog.FunctionArg02 = "終了"
            dreamLog.Write()

            ' ファイルコピーリストをクリアする
            Me._copiedFiles = Nothing
        End Try
    End Function
#End Region

#Region " --- 通番を追加する Protected関数 --- "
    ''' <summary>
    ''' 通番を追加する
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    Protected Function AddColumnNewId(ByRef dt As DataTable) As Boolean
        Logger.DebugOut("[Importer][AddColumnNewId]")
        ' newDt is disposed when the Using block ends, so dt receives newDt.Copy, an independent
        ' table, rather than newDt itself.
        Using newDt As New DataTable
            Try
                ' When NewID already exists the table is left as it is, so a second call does not
                ' reset any values.
                If dt.Columns.Contains("NewID") = False Then
                    ' 通番を追加し、テーブルを分離する
                    newDt.Columns.Add("NewID", GetType(Integer))
                    ' Merging into a table that holds only NewID adds dt's columns after it, along
                    ' with its rows, so each row starts with NewID as DBNull until WriteData fills
                    ' it; for example, columns ID, 緯度 become NewID, ID, 緯度.
                    newDt.Merge(dt)
                    dt.Clear()
                    dt = Nothing
                    ' Because dt is ByRef, the copy replaces the caller's reference; WriteData
                    ' later writes into the NewID column of xml.LocalinfoData rows, which needs
                    ' this column.
                    dt = newDt.Copy
                End If

                Return True
            Catch ex As Exception
                Logger.WarnOut("[Importer][AddColumnNewId]->Exception", ex)
                Throw ex
            End Try
        End Using
    End Function
#End Region

#Region " --- データを削除する Protected関数 --- "
    ''' <summary>
    ''' データを削除する
    ''' </summary>
    ''' <param name="xml"></param>
    ''' <param name="conn"></param>
    ''' <param name="tran"></param>
    ''' <returns></returns>
    Protected Function CleanData(ByRef xml As XmlData, ByRef conn As OleDb.OleDbConnection, ByRef tran As OleDb.OleDbTransaction) As Boolean
        Logger.DebugOut("[Importer][CleanData]")
        Dim cmd As OleDb.OleDbCommand = Nothing

        Try
            cmd = conn.CreateCommand
            cmd.CommandType = CommandType.Text
            ' A command on a connection with a pending OleDb transaction must be enlisted in it;
            ' DoProc always passes the open transaction.
            If tran IsNot Nothing Then
                cmd.Transaction = tran
            End If

            ' ランクマスタを削除する
            If xml.CategoryData.Rows.Count > 0 Then
                cmd.CommandText = "DELETE FROM ランクマスタ WHERE 切替フラグ=" + SharedParameter.LocalinfoNumber.ToString
                cmd.ExecuteNonQuery()
            End If

            ' 緯度経度マスタを削除する
            If xml.LocalinfoData.Rows.Count > 0 Then
                ' Only rows with 物件ID 0 are deleted; MakeRollbackFiles has already moved the
                ' images of these same rows aside.
                cmd.CommandText = "DELETE FROM 緯度経度マスタ WHERE 物件ID=0"
                cmd.ExecuteNonQuery()
            End If

            Return True

        Catch ex As Exception
            Logger.WarnOut("[Importer][CleanData->Catch]", ex)
            Throw ex

        Finally
            If cmd IsNot Nothing Then
                cmd.Dispose()
            End If
        End Try
    End Function
#End Region

#Region " --- データを書き込む Protected関数 --- "
    ''' <summary>
    ''' データを書き込む
    ''' </summary>
    ''' <param name="xml"></param>
    ''' <param name="conn"></param>
    ''' <returns></returns>
    Protected Function WriteData(ByRef xml As XmlData, ByRef conn As OleDb.OleDbConnection, ByRef tran As OleDb.OleDbTransaction) As Boolean
        Logger.DebugOut("[Importer][WriteData]")
        Dim cmd As OleDb.OleDbCommand = Nothing
        Dim keyCmd As OleDb.OleDbCommand = Nothing

        Try
            cmd = conn.CreateCommand
            cmd.CommandType = CommandType.Text
            If tran IsNot Nothing Then
                cmd.Transaction = tran
            End If

            Dim row As DataRow
            ' ランクマスタを更新する
            For Each row In xml.CategoryData.Rows
                ' One command object is reused for every row, so the parameters are cleared first
                ' to keep the previous row's values from carrying over.
                cmd.Parameters.Clear()
                ' 切替フラグ is written into the SQL text as the integer LocalinfoNumber, while the row
                ' values go through ? placeholders, which OleDb binds by position, not by the @
                ' names.
                cmd.CommandText = String.Format("INSERT INTO ランクマスタ (切替フラグ,番号,表示順位,ランク名称) VALUES ({0},?,?,?)", SharedParameter.LocalinfoNumber)
                cmd.Parameters.AddWithValue("@Number", row.Item("番号"))
                cmd.Parameters.AddWithValue("@DisplayOrder", row.Item("表示順位"))
                cmd.Parameters.AddWithValue("@RankName", row.Item("ランク名称").ToString)
                cmd.ExecuteNonQuery()
            Next

            ' キーを取得するためのコマンド
            keyCmd = conn.CreateCommand
            keyCmd.CommandType = CommandType.Text
            ' @@IDENTITY returns the last autonumber generated on this connection, so it is run
            ' right after each INSERT and inside the same transaction.
            keyCmd.CommandText = "SELECT @@IDENTITY"
            If tran IsNot Nothing Then
                keyCmd.Transaction = tran
            End If

            ' 緯度経度マスタを更新する
            Dim sql As String
            Dim kokaiValue As Object
            For Each row In xml.LocalinfoData.Rows
                sql = String.Empty
                kokaiValue = Nothing

                ' With VersionNumber "6", Val gives 6 and the second branch runs; the first branch
                ' applies only to a VersionNumber of 5 or lower.
                If Val(SharedParameter.VersionNumber) <= 5 Then
                    ' V5以下
                    sql = "INSERT INTO 緯度経度マスタ (物件ID,緯度,経度,GoogleMap公開,名称,コメント,分類ID) VALUES (?,?,?,?,?,?,?)"
                Else
                    ' V6以上
                    kokaiValue = "0"
                    ' For example, a NumberString of "5" inserts "0" as 会員公開, while "6" copies the
                    ' row's own value; Val of a non-numeric string is 0, so such a string is
                    ' treated like 5 or lower.
                    If Val(SharedParameter.VersionNumber) >= 6 AndAlso Val(xml.NumberString) <= 5 Then
                        ' 古いバージョン（V5以下）から、V6のExportデータを取り込む場合は、会員公開フラグを一端初期化しておく
                        ' ※V7以上の公開用フラグは、会員公開とは扱いが反対になる（0:公開 1:非公開）
                        '   従い {0} にしておけば、公開してしまう
                    Else
                        kokaiValue = row.Item("会員公開")
                    End If

                    sql = "INSERT INTO 緯度経度マスタ (物件ID,緯度,経度,GoogleMap公開,名称,コメント,分類ID,会員公開) VALUES (?,?,?,?,?,?,?,?)"
                End If

                cmd.CommandText = sql
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@PropertyId", row.Item("物件ID"))
                cmd.Parameters.AddWithValue("@Latitude", row.Item("緯度"))
                cmd.Parameters.AddWithValue("@Longitude", row.Item("経度"))
                cmd.Parameters.AddWithValue("@GoogleMap", row.Item("GoogleMap公開"))
                cmd.Parameters.AddWithValue("@Name", row.Item("名称").ToString)
                cmd.Parameters.AddWithValue("@Comment", row.Item("コメント").ToString)
                cmd.Parameters.AddWithValue("@CategoryId", row.Item("分類ID"))
                ' kokaiValue stays Nothing only on the seven-placeholder path; the
                ' eight-placeholder SQL always gets this eighth value.
                If kokaiValue IsNot Nothing Then
                    cmd.Parameters.AddWithValue("@MemberOpen", kokaiValue)
                End If
                cmd.ExecuteNonQuery()

                ' The identity from the INSERT just run goes into NewID, and AcceptChanges clears
                ' the row's modified state so the edit is no longer pending.
                row.Item("NewID") = keyCmd.ExecuteScalar
                row.AcceptChanges()
            Next

            Return True
        Catch ex As Exception
            Logger.WarnOut("[Importer][WriteData]->Catch", ex)
            Throw ex
        Finally
            If cmd IsNot Nothing Then
                cmd.Dispose()
            End If
            If keyCmd IsNot Nothing Then
                keyCmd.Dispose()
            End If
        End Try
    End Function
#End Region

#Region " --- ファイルのバックアップを行う Protected関数 --- "
    ''' <summary>
    ''' ファイルのバックアップを行う
    ''' </summary>
    ''' <returns></returns>
    Protected Function BackupFiles() As Boolean
        Logger.DebugOut("[Importer][BackupFiles]")
        Try
            ' バックアップフォルダをクリーンする
            SharedProcess.CleanFolder(SharedParameter.GetLocalinfoBackupPath())

            ' ファイルコピー（データベース）
            Dim sourcePath As String
            Dim destinationPath As String
            sourcePath = SharedParameter.GetDatabasePath() + SharedParameter.DatabaseName
            ' Source and target share DatabaseName; the target sits under B_db\ in the localinfo
            ' backup folder, and GetDatabasePath throws ArgumentException if that folder does not
            ' exist after cleaning.
            destinationPath = SharedParameter.GetDatabasePath(SharedParameter.GetLocalinfoBackupPath()) + SharedParameter.DatabaseName
            SharedProcess.CopyFile(sourcePath, destinationPath)

            ' Exportデータのバックアップ
            Using exp As New Exporter
                Try
                    exp.ConnectionString = Me.ConnectionString
                    ' The exporter gets the same worker and event, so its progress messages and
                    ' cancellation checks are those of DoProc.
                    exp.DoProcImportBackup(Me._worker, Me._event)
                Catch ex As Exception
                    ' バックアップの失敗はXMLデータ取得の失敗という事でロールバックされる
                    Logger.WarnOut("[Importer][BackupFiles]->Exception", ex)
                    Throw ex
                End Try
            End Using

            Return True
        Catch ex As Exception
            Logger.WarnOut("[Importer][BackupFiles]->Exception", ex)
            Throw ex
        End Try
    End Function
#End Region

#Region " --- コミットで上書きされるデータのバックアップを行う Protected関数 --- "
    ''' <summary>
    ''' コミットで上書きされるデータのバックアップをとる。
    ''' ロールバック時には、バックアップから復元する
    ''' </summary>
    ''' <returns></returns>
    Protected Function MakeRollbackFiles() As Boolean
        Logger.DebugOut("[Importer][MakeRollbackFiles]")
        ' ファイルインポート中止チェック
        If Me._worker.CancellationPending = True Then Me._event.Cancel = True : Return False

        ' Declared outside the Using block so that Finally can dispose a table left open when an
        ' exception stops a loop midway.
        Dim dtBackUpRollBack As DataTable = Nothing

        Dim destDir As String
        destDir = SharedParameter.GetHtmlOptionPath()

        Dim destMapDir As String
        destMapDir = SharedParameter.GetHtmlMapPath()

        Try
            '************************
            ' ランクマスタ（アイコン）の避難
            '************************
            ' 元ファイルの取得SQL文を作成する
            Using conn As New OleDb.OleDbConnection(Me.ConnectionString)
                ' A separate connection reads the current rows before DoProc opens its
                ' transaction, so the file names come from data that is about to be deleted.
                conn.Open()
                OleDbDataHelper.Connection = conn
                dtBackUpRollBack = OleDbDataHelper.SelectQuery("SELECT * FROM ランクマスタ WHERE 切替フラグ=" + SharedParameter.LocalinfoNumber.ToString)
                '種別によるアイコン・ファイル取得
                If dtBackUpRollBack IsNot Nothing Then
                    Dim countRow As DataRow
                    For Each countRow In dtBackUpRollBack.Rows
                        Dim iconNumber As Integer
                        Dim iconStr As String
                        Dim iconPath As String

                        ' Icon files are numbered one above 番号: 番号 0 looks for point1 and 番号 4 for
                        ' point5, as .gif or .png per IconRegexPattern.
                        iconNumber = Val(countRow("番号").ToString) + 1

                        ' アイコン画像ファイル検索
                        iconStr = SharedProcess.FindFile(destDir, SharedParameter.IconRegexPattern, "point" & iconNumber.ToString)
                        '該当アイコンがある場合、"@@@"を付けたファイル名に改名する
                        If iconStr <> String.Empty Then
                            ' The backup keeps the folder and puts "@@@" before the file name, so
                            ' point3.gif becomes @@@point3.gif, which ReplaceIconRegexPattern
                            ' later matches.
                            iconPath = destDir + SharedParameter.ReplaceKeyword + GetFileName(iconStr)
                            ' Copying instead of moving leaves point2.gif in place; with
                            ' VersionNumber "6" this test is false and every found icon is moved.
                            If iconStr.ToLower = "point2.gif" AndAlso Val(SharedParameter.VersionNumber) <= 5 Then
                                ' PC_terasu_datal.mdb 更新時の不具合回避
                                ' point2.gif を @@@point2.gif にコピーする
                                SharedProcess.CopyFile(iconStr, iconPath)
                            Else
                                SharedProcess.MoveFile(iconStr, iconPath)
                            End If
                        End If
                    Next
                    dtBackUpRollBack.Dispose()
                End If
                dtBackUpRollBack = Nothing


                '************************
                ' 緯度経度マスタ（物件ID=0、画像）の避難
                '************************
                ' 元ファイルの取得SQL文を作成する
                dtBackUpRollBack = OleDbDataHelper.SelectQuery("SELECT * FROM 緯度経度マスタ WHERE 物件ID=0")
                If dtBackUpRollBack IsNot Nothing Then
                    Dim countRow As DataRow
                    For Each countRow In dtBackUpRollBack.Rows
                        Dim imageStr As String
                        Dim imagePath As String
                        ' 該当する画像ファイルがあれば、避難しておく
                        imageStr = SharedProcess.FindFile(destMapDir, SharedParameter.ImageRegexPattern, countRow("ID").ToString)
                        If imageStr <> String.Empty Then
                            imagePath = destMapDir + SharedParameter.ReplaceKeyword + GetFileName(imageStr)
                            SharedProcess.MoveFile(imageStr, imagePath)
                        End If
                    Next
                    dtBackUpRollBack.Dispose()
                End If
                dtBackUpRollBack = Nothing

                conn.Close()
            End Using
            Return True

        Catch ex As Exception
            Logger.WarnOut("[Importer][MakeRollbackFiles]->Catch", ex)
            Throw ex

        Finally
            If dtBackUpRollBack IsNot Nothing Then
                dtBackUpRollBack.Dispose()
                dtBackUpRollBack = Nothing
            End If
        End Try
    End Function
#End Region

#Region " --- インポート対象のファイルをコピーする Protected関数 --- "
    ''' <summary>
    ''' インポート対象のファイルをコピーする
    ''' </summary>
    ''' <param name="xml"></param>
    ''' <returns></returns>
    Protected Function CopyFiles(ByRef xml As XmlData) As Boolean
        Logger.DebugOut("[Importer][CopyFiles]")
        ' Returns False only when both tables are Nothing; DoProc then rolls back the transaction
        ' and restores the renamed files.
        If xml.CategoryData Is Nothing AndAlso xml.LocalinfoData Is Nothing Then
            Return False
        End If
        ' ファイルインポート中止チェック
        If Me._worker.CancellationPending = True Then Me._event.Cancel = True : Return False

        ' The list is created on first use and lives until the Finally in DoProc clears it;
        ' RollbackFiles deletes every path recorded here.
        If Me._copiedFiles Is Nothing Then
            Me._copiedFiles = New List(Of String)
        End If

        Try
            'アイコンリストを取り込む
            For Each countRow As DataRow In xml.CategoryData.Rows

                Dim srcPath As String
                '種別によるアイコン・ファイル取得
                Dim iconNumber As Integer
                iconNumber = Val(countRow("番号").ToString) + 1
                ' Source icons come from the export's ico\ folder with the same point(番号+1) naming
                ' used for the backup, and keep their file name in the option folder.
                srcPath = SharedProcess.FindFile(xml.FilePath + SharedParameter.LocalIconFolder, SharedParameter.IconRegexPattern, "point" & iconNumber.ToString)
                If srcPath <> String.Empty Then
                    Dim dstPath As String
                    dstPath = SharedParameter.GetHtmlOptionPath() & GetFileName(srcPath)
                    SharedProcess.CopyFile(srcPath, dstPath)
                    ' The write time is set to the import time instead of keeping the exported
                    ' file's time.
                    System.IO.File.SetLastWriteTime(dstPath, DateTime.Now)
                    ' A path is added only after its copy succeeds, so after a failure only
                    ' completed copies are listed for deletion.
                    Me._copiedFiles.Add(dstPath)
                End If
            Next

            '画像リンク用画像を取り込む
            For Each countRow As DataRow In xml.LocalinfoData.Rows

                Dim srcPath As String
                ' The source image is found by the export's own ID, but the target is named by
                ' NewID: ID 15 with NewID 203 copies img\15.jpg to 203.jpg in the map folder.
                srcPath = SharedProcess.FindFile(xml.FilePath + SharedParameter.LocalImageFolder, SharedParameter.ImageRegexPattern, countRow("ID").ToString)
                If srcPath <> String.Empty Then
                    Dim dstPath As String
                    dstPath = SharedParameter.GetHtmlMapPath() & countRow.Item("NewID").ToString & GetExtension(srcPath)
                    SharedProcess.CopyFile(srcPath, dstPath)
                    System.IO.File.SetLastWriteTime(dstPath, DateTime.Now)
                    Me._copiedFiles.Add(dstPath)
                End If
            Next

            Return True

        Catch ex As Exception
            Logger.WarnOut("[Importer][CopyFiles]->Exception", ex)
            Throw ex
        End Try
    End Function
#End Region

#Region " --- コピーしたファイルをコミット（不要なファイルの削除）する Protected関数 --- "
    ''' <summary>
    ''' コピーしたファイルをコミット（不要なファイルの削除）する
    ''' </summary>
    ''' <returns></returns>
    Protected Function CommitFiles() As Boolean
        Logger.DebugOut("[Importer][CommitFiles]")
        Try
            ' バックアップ用ファイルを削除する
            Dim file As String
            ' Only names that start with "@@@" and match the icon pattern, in any case, are
            ' deleted, so the newly copied pointN files stay.
            If IO.Directory.Exists(SharedParameter.GetHtmlOptionPath) Then
                For Each file In IO.Directory.GetFiles(SharedParameter.GetHtmlOptionPath)
                    If Regex.IsMatch(GetFileName(file), SharedParameter.ReplaceIconRegexPattern, RegexOptions.IgnoreCase) Then
                        IO.File.Delete(file)
                    End If
                Next
            End If

            ' マップファイル
            If IO.Directory.Exists(SharedParameter.GetHtmlMapPath) Then

                ' バックアップ用ファイルを削除する
                Dim mapFile As String
                ' Only @@@N.jpg backups are deleted here; the new images named by NewID remain.
                For Each mapFile In IO.Directory.GetFiles(SharedParameter.GetHtmlMapPath)
                    If Regex.IsMatch(GetFileName(mapFile), SharedParameter.ReplaceImageRegexPattern, RegexOptions.IgnoreCase) Then
                        IO.File.Delete(mapFile)
                    End If
                Next
            End If

            Return True

        Catch ex As Exception
            Logger.WarnOut("[Importer][CommitFiles]->Exception", ex)
            Throw ex
        End Try
    End Function
#End Region

#Region " --- エラー時に、コピーしたデータをロールバックする Protected関数 --- "
    ''' <summary>
    ''' エラー時に、コピーしたデータをロールバックする
    ''' </summary>
    ''' <returns></returns>
    Protected Function RollbackFiles() As Boolean
        Logger.DebugOut("[Importer][RollbackFiles]")
        Try
            ' コピーしたファイルを削除する
            If Me._copiedFiles IsNot Nothing AndAlso Me._copiedFiles.Count > 0 Then
                For Each copied As String In Me._copiedFiles
                    ' With VersionNumber "6" this test is false, so every recorded copy is
                    ' deleted.
                    If copied.ToLower = "point2.gif" AndAlso Val(SharedParameter.VersionNumber) <= 5 Then
                        ' PC_terasu_datal.mdb 更新時の不具合回避
                        ' point2.gif は削除しない
                    Else
                        IO.File.Delete(copied)
                    End If
                Next
            End If

            Dim file As String
            ' The folders are scanned instead of a list, so every "@@@" file present is restored,
            ' including ones moved before a failure inside MakeRollbackFiles.
            If IO.Directory.Exists(SharedParameter.GetHtmlOptionPath()) Then
                ' バックアップ用ファイルの名前を戻す
                For Each file In IO.Directory.GetFiles(SharedParameter.GetHtmlOptionPath())  'カレントディレクトリのファイル一覧
                    If Regex.IsMatch(GetFileName(file), SharedParameter.ReplaceIconRegexPattern, RegexOptions.IgnoreCase) Then
                        'ファイル名を変更
                        SharedProcess.MoveFile(file, file.Replace(SharedParameter.ReplaceKeyword, String.Empty))
                    End If
                Next
            End If

            If IO.Directory.Exists(SharedParameter.GetHtmlMapPath) Then
                ' マップファイル
                ' バックアップ用ファイルの名前を戻す
                Dim mapFile As String
                For Each mapFile In IO.Directory.GetFiles(SharedParameter.GetHtmlMapPath)   'カレントディレクトリのファイル一覧
                    ' Map backups are restored the same way, for example @@@15.jpg back to 15.jpg.
                    If Regex.IsMatch(GetFileName(mapFile), SharedParameter.ReplaceImageRegexPattern, RegexOptions.IgnoreCase) Then
                        'ファイル名を変更
                        SharedProcess.MoveFile(mapFile, mapFile.Replace(SharedParameter.ReplaceKeyword, String.Empty))
                    End If
                Next
            End If

            Return True

        Catch ex As Exception
            Logger.WarnOut("[Importer][RollbackFiles]->Exception", ex)
            Throw ex
        End Try
    End Function
#End Region

End Class
