<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProcessControl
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
        Me.processLabel = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.completedLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'processLabel
        '
        Me.processLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.processLabel.Location = New System.Drawing.Point(7, 6)
        Me.processLabel.Name = "processLabel"
        Me.processLabel.Size = New System.Drawing.Size(350, 57)
        Me.processLabel.TabIndex = 0
        Me.processLabel.Text = "メッセージ"
        Me.processLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(10, 66)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(347, 23)
        Me.ProgressBar1.TabIndex = 1
        '
        'closeButton
        '
        Me.closeButton.Enabled = False
        Me.closeButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.closeButton.Location = New System.Drawing.Point(277, 216)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(90, 30)
        Me.closeButton.TabIndex = 3
        Me.closeButton.Text = "終了"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'completedLabel
        '
        Me.completedLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.completedLabel.Location = New System.Drawing.Point(7, 119)
        Me.completedLabel.Name = "completedLabel"
        Me.completedLabel.Size = New System.Drawing.Size(350, 57)
        Me.completedLabel.TabIndex = 2
        Me.completedLabel.Text = "「@@@」の処理が完了しました。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "「終了」ボタンをクリックしてこのツールを終了させてください。"
        Me.completedLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.completedLabel.Visible = False
        '
        'ProcessControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.completedLabel)
        Me.Controls.Add(Me.processLabel)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.closeButton)
        Me.Name = "ProcessControl"
        Me.Size = New System.Drawing.Size(370, 249)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents processLabel As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents completedLabel As System.Windows.Forms.Label

End Class
