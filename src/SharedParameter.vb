' Holds this tool's application-wide constants: identification keys, version, database and log
' settings, folder names, and the file-name patterns the importer uses to find icons, map images
' and their "@@@" backups. IconRegexPattern, for example, matches point12.gif or point3.png but
' not point.gif, and the Replace patterns demand the "@@@" prefix. Each Get...Path function builds
' a folder path by appending a fixed folder name to ApplicationPath, which is set at runtime, or
' to a given folder that must already exist. GetLocalinfoOutputPath and GetLocalinfoBackupPath go
' one level deeper through GetLocalinfoRootPath.
Imports System.IO

Public Class SharedParameter

#Region " --- 共有定数 --- "
    ''' <summary> インポートキー </summary>
    Public Shared ReadOnly KeyImport As String = "imp"
    ''' <summary> エクスポートキー </summary>
    Public Shared ReadOnly KeyExport As String = "exp"
    ''' <summary> スタンドアローン用キー </summary>
    Public Shared ReadOnly KeyStandalone As String = "sa"
    ''' <summary> マルチストア用キー </summary>
    Public Shared ReadOnly KeyMultistore As String = "ms"

    ''' <summary> アプリケーションタイトル </summary>
    Public Shared ReadOnly ApplicationTitle As String = "＠dream-Progre売買版V6 - " & "地域情報同期ツール"
    ''' <summary> アプリケーション記号 </summary>
    Public Shared ReadOnly ApplicationSymbol As String = "B"
    ''' <summary> バージョン番号[シート連番] </summary>
    Public Shared ReadOnly VersionNumber As String = "6"

    ''' <summary> 参照ボタン押下時のフォルダ選択ダイアログ 初期表示時の例 </summary>
    Public Shared ReadOnly FolderBrowseExsample As String = "C:\Program Files\SampleVendor\@dreamprogre\C5"
    ''' <summary> マルチストア用ディレクトリ名 </summary>
    Public Shared UniqueName As String = String.Concat(Environment.MachineName, ".", Environment.UserName)


    ''' <summary> ランクマスタの 切替フラグ </summary>
    Public Shared ReadOnly LocalinfoNumber As Integer = 21
#End Region

#Region " --- 共有変数 --- "
    ''' <summary> アプリケーションパス </summary>
    Public Shared ApplicationPath As String = String.Empty
    ''' <summary> データベースフォルダ </summary>
    Public Shared ReadOnly DatabaseFolder As String = "B_db\"
    ''' <summary> データベース ファイル名 </summary>
    Public Shared ReadOnly DatabaseName As String = "B6ProDB.mdb"
    ''' <summary> データベース パスワード </summary>
    Public Shared ReadOnly DatabasePassword As String = "<DATABASE_PASSWORD>"
    ''' <summary> HTML出力用 地図画像フォルダ </summary>
    Public Shared ReadOnly HtmlMapFolder As String = "B_Html\9\"
    ''' <summary> HTML出力用 オプションフォルダ </summary>
    Public Shared ReadOnly HtmlOptionFolder As String = "B_Html\option\"
    ''' <summary> 連携情報ファルダ </summary>
    Public Shared ReadOnly SystemFolder As String = "B_system\"
    ''' <summary> 一時ファイルフォルダ </summary>
    Public Shared ReadOnly TemporaryFolder As String = "B_Temp\"

    ''' <summary> 地域情報Exportルートフォルダ </summary>
    Public Shared ReadOnly LocalRootFolder As String = "localinfo\"
    ''' <summary> 地域物件情報Exportバックアップフォルダ </summary>
    Public Shared ReadOnly LocalBackupFolder As String = "backup\"
    ''' <summary> 地域情報Export出力フォルダ </summary>
    Public Shared ReadOnly LocalOutputFolder As String = "output\"
    ''' <summary> 地域物件情報フォルダ </summary>
    Public Shared ReadOnly LocalImageFolder As String = "img\"
    ''' <summary> リンクバーアイコン情報フォルダ </summary>
    Public Shared ReadOnly LocalIconFolder As String = "ico\"
    ''' <summary> 地域物件情報XMLファイル名 </summary>
    Public Shared ReadOnly XmlName As String = "data"
    ''' <summary>
    ''' XmlName is declared above this line, and Shared fields initialize in declaration order, so
    ''' this evaluates to "data.xml"; if it were placed earlier, XmlName would still be Nothing and
    ''' the result would be ".xml".
    ''' </summary>
    Public Shared ReadOnly XmlFileName As String = SharedParameter.XmlName + ".xml"

    ''' <summary> ログ保存フォルダ </summary>
    Public Shared ReadOnly DreamLogFolder As String = "B_log\"
    ''' <summary> dream-Progreログファイル </summary>
    Public Shared ReadOnly DreamLogDatabase As String = "B_2000-%date%.log"
    ''' <summary> dream-Progreログパスワード </summary>
    Public Shared ReadOnly DreamLogPassword As String = "<LOG_PASSWORD>"

    ' アイコンファイルの検索パターン
    Public Shared ReadOnly IconRegexPattern As String = "^point\d{1,}(?:\.png$|\.gif$)"
    ' イメージファイルの検索パターン
    Public Shared ReadOnly ImageRegexPattern As String = "^\d{1,}\.jpg$"
    ' 置換ファイルのCheck正規表現
    Public Shared ReadOnly ReplaceIconRegexPattern As String = "^@@@point\d{1,}(?:\.png$|\.gif$)"
    ' 置換ファイルのCheck正規表現
    Public Shared ReadOnly ReplaceImageRegexPattern As String = "^@@@\d{1,}\.jpg$"
    ' "@@@"キーワード
    Public Shared ReadOnly ReplaceKeyword As String = "@@@"
#End Region


#Region " --- アプリケーション名称を取得する関数 --- "
    ''' <summary>
    ''' アプリケーション名称を取得する
    ''' </summary>
    ''' <param name="symbol"></param>
    ''' <param name="number"></param>
    ''' <returns></returns>
    Public Shared Function GetApplicationName(ByVal symbol As String, ByVal number As String) As String
        ' An unknown symbol leaves app empty: ("B", "6") gives 売買版V6, ("C", "5") gives 賃貸版V5, and
        ' ("X", "6") gives only V6.
        Dim app As String = String.Empty
        Select Case symbol
            Case "C"
                app = "賃貸版"
            Case "B"
                app = "売買版"
        End Select

        Return app + "V" + number
    End Function
#End Region

#Region " --- DatabaseFolder を取得する関数 --- "
    ''' <summary>
    ''' データベースフォルダーパスを取得する
    ''' </summary>
    ''' <param name="specificPath">特定のパス</param>
    ''' <returns></returns>
    Public Shared Function GetDatabasePath(Optional ByVal specificPath As String = "") As String
        ' An empty argument resolves under ApplicationPath; any other value must be an existing
        ' directory.
        If specificPath = String.Empty Then
            Return Utilities.AddBackslashEndsWith(SharedParameter.ApplicationPath, "\") + SharedParameter.DatabaseFolder

        ElseIf Directory.Exists(specificPath) Then
            Return Utilities.AddBackslashEndsWith(specificPath, "\") + SharedParameter.DatabaseFolder
        End If

        ' Reached only when specificPath is non-empty and is not an existing directory.
        Throw New ArgumentException()
    End Function
#End Region

#Region " --- DreamLogFolder を取得する関数 --- "
    ''' <summary>
    ''' ログファイル保存フォルダーパスを取得する
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetDreamLogPath() As String
        ' Built from ApplicationPath with no existence check, so the returned folder may not exist
        ' yet.
        Return Utilities.AddBackslashEndsWith(SharedParameter.ApplicationPath, "\") + SharedParameter.DreamLogFolder
    End Function
#End Region

#Region " --- HtmlMapFolder を取得する関数 --- "
    ''' <summary>
    ''' HTML出力フォルダーパス（地図画像）を取得する
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetHtmlMapPath() As String
        ' Map images named by number, and their "@@@" backups, live here; Importer scans this
        ' folder in CommitFiles and RollbackFiles.
        Return Utilities.AddBackslashEndsWith(SharedParameter.ApplicationPath, "\") + SharedParameter.HtmlMapFolder
    End Function
#End Region

#Region " --- HtmlOptionFolder を取得する関数 --- "
    ''' <summary>
    ''' HTML出力フォルダーパス（option）を取得する
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetHtmlOptionPath() As String
        ' Icon files named pointN, and their "@@@" backups, live here, and Importer scans this
        ' folder the same way.
        Return Utilities.AddBackslashEndsWith(SharedParameter.ApplicationPath, "\") + SharedParameter.HtmlOptionFolder
    End Function
#End Region

#Region " --- SystemFolder を取得する関数 --- "
    ''' <summary>
    ''' システムフォルダーパスを取得する
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetSystemPath() As String
        ' Same ApplicationPath-based pattern as the other getters, with SystemFolder appended.
        Return Utilities.AddBackslashEndsWith(SharedParameter.ApplicationPath, "\") + SharedParameter.SystemFolder
    End Function
#End Region

#Region " --- TemporaryFolder を取得する関数 --- "
    ''' <summary>
    ''' テンポラリフォルダーパスを取得する
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetTemporaryPath() As String
        ' Same pattern, with TemporaryFolder appended.
        Return Utilities.AddBackslashEndsWith(SharedParameter.ApplicationPath, "\") + SharedParameter.TemporaryFolder
    End Function
#End Region

#Region " --- LocalRootFolder を取得する関数 --- "
    ''' <summary>
    ''' LocalRootFolderを取得する
    ''' </summary>
    ''' <param name="specificPath">特定のパス</param>
    ''' <returns></returns>
    Protected Shared Function GetLocalinfoRootPath(Optional ByVal specificPath As String = "") As String
        ' Declared Protected Shared, so only this class or a subclass can call it; the public
        ' output and backup getters wrap it.
        If specificPath = String.Empty Then
            Return Utilities.AddBackslashEndsWith(SharedParameter.ApplicationPath, "\") + SharedParameter.LocalRootFolder

        ElseIf Directory.Exists(specificPath) Then
            Return Utilities.AddBackslashEndsWith(specificPath, "\") + SharedParameter.LocalRootFolder
        End If

        Throw New ArgumentException()
    End Function
#End Region

#Region " --- LocalOutputFolder を取得する関数 --- "
    ''' <summary>
    ''' LocalOutputFolderを取得する
    ''' </summary>
    ''' <param name="specificPath">特定のパス</param>
    ''' <returns></returns>
    Public Shared Function GetLocalinfoOutputPath(Optional ByVal specificPath As String = "") As String
        If specificPath = String.Empty Then
            ' Both branches make the same call; the second only checks that the directory exists,
            ' and GetLocalinfoRootPath then repeats that check. The result is specificPath or
            ' ApplicationPath, then localinfo\, then output\.
            Return Utilities.AddBackslashEndsWith(GetLocalinfoRootPath(specificPath), "\") + SharedParameter.LocalOutputFolder

        ElseIf Directory.Exists(specificPath) Then
            Return Utilities.AddBackslashEndsWith(GetLocalinfoRootPath(specificPath), "\") + SharedParameter.LocalOutputFolder
        End If

        Throw New ArgumentException()
    End Function
#End Region

#Region " --- LocalBackupFolder を取得する関数 --- "
    ''' <summary>
    ''' LocalBackupFolderを取得する
    ''' </summary>
    ''' <param name="specificPath">特定のパス</param>
    ''' <returns></returns>
    Public Shared Function GetLocalinfoBackupPath(Optional ByVal specificPath As String = "") As String
        If specificPath = String.Empty Then
            ' Same structure as GetLocalinfoOutputPath with backup\ as the last folder;
            ' BackupFiles cleans this folder and copies the database file under its B_db\ folder.
            Return Utilities.AddBackslashEndsWith(GetLocalinfoRootPath(specificPath), "\") + SharedParameter.LocalBackupFolder

        ElseIf Directory.Exists(specificPath) Then
            Return Utilities.AddBackslashEndsWith(GetLocalinfoRootPath(specificPath), "\") + SharedParameter.LocalBackupFolder
        End If

        Throw New ArgumentException()
    End Function
#End Region


End Class
