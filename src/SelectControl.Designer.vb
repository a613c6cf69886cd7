<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectControl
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
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.importRadioButton = New System.Windows.Forms.RadioButton
        Me.exportRadioButton = New System.Windows.Forms.RadioButton
        Me.closeButton = New System.Windows.Forms.Button
        Me.nextButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(350, 70)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "このツールは他の版で作成された地図の地域情報データ（文字、画像）を同期させるためのツール" & _
            "です。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "操作を選択してください。"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(106, 135)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(237, 39)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "同期用データを作成し、この版の地域情報データを他の版で取り込めるようにします。"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(106, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(237, 39)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "地域情報データを他の版で作成された地域情報データに置き換えます。"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'importRadioButton
        '
        Me.importRadioButton.AutoSize = True
        Me.importRadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.importRadioButton.Location = New System.Drawing.Point(21, 90)
        Me.importRadioButton.Name = "importRadioButton"
        Me.importRadioButton.Size = New System.Drawing.Size(71, 19)
        Me.importRadioButton.TabIndex = 1
        Me.importRadioButton.Text = "インポート"
        Me.importRadioButton.UseVisualStyleBackColor = True
        '
        'exportRadioButton
        '
        Me.exportRadioButton.AutoSize = True
        Me.exportRadioButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.exportRadioButton.Location = New System.Drawing.Point(21, 145)
        Me.exportRadioButton.Name = "exportRadioButton"
        Me.exportRadioButton.Size = New System.Drawing.Size(79, 19)
        Me.exportRadioButton.TabIndex = 3
        Me.exportRadioButton.Text = "エクスポート"
        Me.exportRadioButton.UseVisualStyleBackColor = True
        '
        'closeButton
        '
        Me.closeButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.closeButton.Location = New System.Drawing.Point(277, 216)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(90, 30)
        Me.closeButton.TabIndex = 6
        Me.closeButton.Text = "キャンセル"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'nextButton
        '
        Me.nextButton.Enabled = False
        Me.nextButton.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.nextButton.Location = New System.Drawing.Point(181, 216)
        Me.nextButton.Name = "nextButton"
        Me.nextButton.Size = New System.Drawing.Size(90, 30)
        Me.nextButton.TabIndex = 5
        Me.nextButton.Text = "次へ"
        Me.nextButton.UseVisualStyleBackColor = True
        '
        'SelectControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.nextButton)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.importRadioButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.exportRadioButton)
        Me.Name = "SelectControl"
        Me.Size = New System.Drawing.Size(370, 249)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents importRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents exportRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents nextButton As System.Windows.Forms.Button

End Class
