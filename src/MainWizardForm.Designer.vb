<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainWizardForm
    Inherits RL3.Windows.Forms.BaseForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SelectControl1 = New Localinfo.SelectControl()
        Me.FolderControl1 = New Localinfo.FolderControl()
        Me.ReadyControl1 = New Localinfo.ReadyControl()
        Me.ProcessControl1 = New Localinfo.ProcessControl()
        Me.processBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'SelectControl1
        '
        Me.SelectControl1.Location = New System.Drawing.Point(0, 0)
        Me.SelectControl1.Name = "SelectControl1"
        Me.SelectControl1.TabIndex = 0
        '
        'FolderControl1
        '
        Me.FolderControl1.Location = New System.Drawing.Point(0, 0)
        Me.FolderControl1.Name = "FolderControl1"
        Me.FolderControl1.TabIndex = 1
        '
        'ReadyControl1
        '
        Me.ReadyControl1.Location = New System.Drawing.Point(0, 0)
        Me.ReadyControl1.Name = "ReadyControl1"
        Me.ReadyControl1.TabIndex = 2
        '
        'ProcessControl1
        '
        Me.ProcessControl1.Location = New System.Drawing.Point(0, 0)
        Me.ProcessControl1.Name = "ProcessControl1"
        Me.ProcessControl1.TabIndex = 3
        '
        'processBackgroundWorker
        '
        Me.processBackgroundWorker.WorkerReportsProgress = True
        '
        'MainWizardForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(370, 249)
        Me.Controls.Add(Me.SelectControl1)
        Me.Controls.Add(Me.FolderControl1)
        Me.Controls.Add(Me.ReadyControl1)
        Me.Controls.Add(Me.ProcessControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MainWizardForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MainWizardForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SelectControl1 As Localinfo.SelectControl
    Friend WithEvents FolderControl1 As Localinfo.FolderControl
    Friend WithEvents ReadyControl1 As Localinfo.ReadyControl
    Friend WithEvents ProcessControl1 As Localinfo.ProcessControl
    Friend WithEvents processBackgroundWorker As System.ComponentModel.BackgroundWorker

End Class
