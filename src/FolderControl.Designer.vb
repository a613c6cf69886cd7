Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderControl
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.exsampleLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.localinfoLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.categoryLabel = New System.Windows.Forms.Label()
        Me.sourceLabel = New System.Windows.Forms.Label()
        Me.datetimeLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pathTextBox = New System.Windows.Forms.TextBox()
        Me.browseButton = New System.Windows.Forms.Button()
        Me.previousButton = New System.Windows.Forms.Button()
        Me.nextButton = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'exsampleLabel
        '
        Me.exsampleLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.exsampleLabel.Location = New System.Drawing.Point(10, 10)
        Me.exsampleLabel.Name = "exsampleLabel"
        Me.exsampleLabel.Size = New System.Drawing.Size(350, 57)
        Me.exsampleLabel.TabIndex = 0
        Me.exsampleLabel.Text = "地域情報データを出力した＠dreamフォルダを指定してください。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " 例）C:\Program File" & _
    "s\AllaDex\@dreamprogre\C5"
        Me.exsampleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.localinfoLabel)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.categoryLabel)
        Me.GroupBox1.Controls.Add(Me.sourceLabel)
        Me.GroupBox1.Controls.Add(Me.datetimeLabel)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.pathTextBox)
        Me.GroupBox1.Controls.Add(Me.browseButton)
        Me.GroupBox1.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(13, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(347, 140)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "同期用地域情報データの場所"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(20, 113)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(107, 15)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "地域情報データ数："
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(131, 15)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "地域情報分類データ数："
        '
        'localinfoLabel
        '
        Me.localinfoLabel.AutoSize = True
        Me.localinfoLabel.Location = New System.Drawing.Point(157, 113)
        Me.localinfoLabel.Name = "localinfoLabel"
        Me.localinfoLabel.Size = New System.Drawing.Size(54, 15)
        Me.localinfoLabel.TabIndex = 9
        Me.localinfoLabel.Text = "localinfo"
        Me.localinfoLabel.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 75)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(55, 15)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "作成日："
        '
        'categoryLabel
        '
        Me.categoryLabel.AutoSize = True
        Me.categoryLabel.Location = New System.Drawing.Point(157, 94)
        Me.categoryLabel.Name = "categoryLabel"
        Me.categoryLabel.Size = New System.Drawing.Size(58, 15)
        Me.categoryLabel.TabIndex = 7
        Me.categoryLabel.Text = "category"
        Me.categoryLabel.Visible = False
        '
        'sourceLabel
        '
        Me.sourceLabel.AutoSize = True
        Me.sourceLabel.Location = New System.Drawing.Point(157, 56)
        Me.sourceLabel.Name = "sourceLabel"
        Me.sourceLabel.Size = New System.Drawing.Size(45, 15)
        Me.sourceLabel.TabIndex = 3
        Me.sourceLabel.Text = "source"
        Me.sourceLabel.Visible = False
        '
        'datetimeLabel
        '
        Me.datetimeLabel.AutoSize = True
        Me.datetimeLabel.Location = New System.Drawing.Point(157, 75)
        Me.datetimeLabel.Name = "datetimeLabel"
        Me.datetimeLabel.Size = New System.Drawing.Size(60, 15)
        Me.datetimeLabel.TabIndex = 5
        Me.datetimeLabel.Text = "datetime"
        Me.datetimeLabel.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 15)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "出力元："
        '
        'pathTextBox
        '
        Me.pathTextBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.pathTextBox.Location = New System.Drawing.Point(6, 27)
        Me.pathTextBox.Name = "pathTextBox"
        Me.pathTextBox.ReadOnly = True
        Me.pathTextBox.Size = New System.Drawing.Size(269, 23)
        Me.pathTextBox.TabIndex = 0
        '
        'browseButton
        '
        Me.browseButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.browseButton.Location = New System.Drawing.Point(281, 22)
        Me.browseButton.Name = "browseButton"
        Me.browseButton.Size = New System.Drawing.Size(60, 30)
        Me.browseButton.TabIndex = 1
        Me.browseButton.Text = "参照"
        Me.browseButton.UseVisualStyleBackColor = True
        '
        'previousButton
        '
        Me.previousButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.previousButton.Location = New System.Drawing.Point(85, 216)
        Me.previousButton.Name = "previousButton"
        Me.previousButton.Size = New System.Drawing.Size(90, 30)
        Me.previousButton.TabIndex = 2
        Me.previousButton.Text = "戻る"
        Me.previousButton.UseVisualStyleBackColor = True
        '
        'nextButton
        '
        Me.nextButton.Enabled = False
        Me.nextButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.nextButton.Location = New System.Drawing.Point(181, 216)
        Me.nextButton.Name = "nextButton"
        Me.nextButton.Size = New System.Drawing.Size(90, 30)
        Me.nextButton.TabIndex = 3
        Me.nextButton.Text = "次へ"
        Me.nextButton.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'closeButton
        '
        Me.closeButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.closeButton.Location = New System.Drawing.Point(277, 216)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(90, 30)
        Me.closeButton.TabIndex = 4
        Me.closeButton.Text = "キャンセル"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'FolderControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.previousButton)
        Me.Controls.Add(Me.nextButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.exsampleLabel)
        Me.Name = "FolderControl"
        Me.Size = New System.Drawing.Size(370, 249)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents exsampleLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents previousButton As System.Windows.Forms.Button
    Friend WithEvents nextButton As System.Windows.Forms.Button
    Friend WithEvents pathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents browseButton As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents sourceLabel As System.Windows.Forms.Label
    Friend WithEvents datetimeLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents localinfoLabel As System.Windows.Forms.Label
    Friend WithEvents categoryLabel As System.Windows.Forms.Label

End Class
