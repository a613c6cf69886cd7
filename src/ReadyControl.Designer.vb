<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReadyControl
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.readyLabel = New System.Windows.Forms.Label
        Me.nextButton = New System.Windows.Forms.Button
        Me.previousButton = New System.Windows.Forms.Button
        Me.closeButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'readyLabel
        '
        Me.readyLabel.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.readyLabel.Location = New System.Drawing.Point(10, 10)
        Me.readyLabel.Name = "readyLabel"
        Me.readyLabel.Size = New System.Drawing.Size(350, 57)
        Me.readyLabel.TabIndex = 0
        Me.readyLabel.Text = "「@@@」の準備が整いました。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "「開始」ボタンをクリックすると処理を開始します。"
        Me.readyLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nextButton
        '
        Me.nextButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.nextButton.Location = New System.Drawing.Point(181, 216)
        Me.nextButton.Name = "nextButton"
        Me.nextButton.Size = New System.Drawing.Size(90, 30)
        Me.nextButton.TabIndex = 2
        Me.nextButton.Text = "開始"
        Me.nextButton.UseVisualStyleBackColor = True
        '
        'previousButton
        '
        Me.previousButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.previousButton.Location = New System.Drawing.Point(85, 216)
        Me.previousButton.Name = "previousButton"
        Me.previousButton.Size = New System.Drawing.Size(90, 30)
        Me.previousButton.TabIndex = 1
        Me.previousButton.Text = "戻る"
        Me.previousButton.UseVisualStyleBackColor = True
        '
        'closeButton
        '
        Me.closeButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.closeButton.Location = New System.Drawing.Point(277, 216)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(90, 30)
        Me.closeButton.TabIndex = 3
        Me.closeButton.Text = "キャンセル"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'ReadyControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.previousButton)
        Me.Controls.Add(Me.nextButton)
        Me.Controls.Add(Me.readyLabel)
        Me.Name = "ReadyControl"
        Me.Size = New System.Drawing.Size(370, 249)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents readyLabel As System.Windows.Forms.Label
    Friend WithEvents nextButton As System.Windows.Forms.Button
    Friend WithEvents previousButton As System.Windows.Forms.Button
    Friend WithEvents closeButton As System.Windows.Forms.Button

End Class
