' Wizard page where the user picks a folder that holds exported local information data. The browse
' handler reopens the folder dialog until the chosen folder contains the expected XML file or the
' user cancels. It then reads that file and shows its source, creation time, category count and
' information count, and enables Next. The _path and _first fields persist between calls, so later
' dialogs start at the last choice and FirstCheck stops opening the dialog once a load has
' succeeded.
Imports RL3
Imports RL3.Utilities
Imports System.IO

Partial Public Class FolderControl
    ''' <summary>
    ''' Starting folder for the dialog, overwritten by each confirmed selection even when that
    ''' folder lacks data.
    ''' </summary>
    Protected _path As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)

    ''' <summary>
    ''' Becomes True only after a folder's XML has been read and displayed.
    ''' </summary>
    Protected _first As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' These buttons are wired here rather than with Handles, so adding a Handles clause as
        ' well would run each handler twice.
        AddHandler previousButton.Click, AddressOf previousButton_Click
        AddHandler nextButton.Click, AddressOf nextButton_Click
        AddHandler closeButton.Click, AddressOf closeButton_Click
    End Sub

    Public ReadOnly Property Path() As String
        Get
            Return _path
        End Get
    End Property

    ''' <summary>
    ''' Cancelling or a failed read leaves _first False, so every later call opens the dialog again.
    ''' </summary>
    Public Sub FirstCheck()
        If _first = False Then
            browseButton_Click(browseButton, New EventArgs())
        End If
    End Sub

    Private Sub FolderControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        exsampleLabel.Text = "地域情報データを出力した＠dreamフォルダを指定してください。" _
                         & vbCrLf & "例）" & SharedParameter.FolderBrowseExsample
    End Sub

    Private Sub browseButton_Click(sender As Object, e As EventArgs) _
        Handles browseButton.Click

        ' The Finally block re-enables Browse on every exit, but only a successful load re-enables
        ' Next.
        browseButton.Enabled = False
        nextButton.Enabled = False

        Try
            ' Exits only when the data file exists; cancelling the dialog leaves via Exit Sub
            ' instead.
            Do
                '初期値を設定
                With FolderBrowserDialog1
                    .Description = "地域情報データを出力した＠dreamフォルダを指定してください。" & vbCrLf & _
                    vbCrLf & "　例） " + SharedParameter.FolderBrowseExsample + "など"
                    .ShowNewFolderButton = False
                    .SelectedPath = _path

                    'ダイアログを表示する
                    If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                        ' Exit Sub inside Try still runs the Finally block.
                        Exit Sub
                    End If
                    'パスを保持する
                    _path = Utilities.AddBackslashEndsWith(.SelectedPath, "\")
                End With

                If File.Exists(SharedParameter.GetLocalinfoOutputPath(_path) & SharedParameter.XmlFileName) Then
                    '地域情報データあり
                    Exit Do

                Else
                    '地域情報データなし
                    MessageBox.Show("指定された場所には同期用として出力された地域情報データが存在しません。", _
                                    "データ読み取りエラー", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
                End If
            Loop

            Using libdata As XmlData = New XmlData()

                'xmlの取り込み（ローカルユーザにおいて作成したもの）
                libdata.FilePath = SharedParameter.GetLocalinfoOutputPath(_path)
                ' On a failed read, Next stays disabled and the labels keep their earlier values.
                If Not libdata.Read() Then
                    Exit Sub
                End If

                '画面反映
                Me.SuspendLayout()
                With libdata
                    '出力元
                    sourceLabel.Visible = True
                    sourceLabel.Text = SharedParameter.GetApplicationName(.SymbolString, _
                                                                   .NumberString)

                    '作成日
                    datetimeLabel.Visible = True
                    datetimeLabel.Text = .DatetimeString

                    '分類
                    categoryLabel.Visible = True
                    ' A missing table is displayed as a count of 0 instead of throwing.
                    If .CategoryData IsNot Nothing Then
                        categoryLabel.Text = .CategoryData.Rows.Count.ToString()
                    Else
                        categoryLabel.Text = "0"
                    End If

                    '情報
                    localinfoLabel.Visible = True
                    If .LocalinfoData IsNot Nothing Then
                        localinfoLabel.Text = .LocalinfoData.Rows.Count.ToString()
                    Else
                        localinfoLabel.Text = "0"
                    End If
                End With
                Me.ResumeLayout()
            End Using

            'textBoxの表示書き替え
            pathTextBox.Text = _path

            nextButton.Enabled = True

            _first = True

        Catch ex As Exception
            Logger.WarnOut("[FolderControl][browseButton_Click]->Exception", ex, Nothing, "", 0)
            ' The exception is logged, then passed to the caller after Finally re-enables Browse.
            Throw ex

        Finally
            browseButton.Enabled = True
        End Try

    End Sub

    Private Sub nextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The cast throws InvalidCastException if the control is not hosted on a MainWizardForm.
        DirectCast(ParentForm, MainWizardForm).NextPage(Me)
    End Sub

    Private Sub previousButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DirectCast(ParentForm, MainWizardForm).PreviousPage(Me)
    End Sub

    Private Sub closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ParentForm.Close()
    End Sub

End Class
