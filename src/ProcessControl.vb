Partial Public Class ProcessControl

    Public Sub New()
        InitializeComponent()
        ' Wired after InitializeComponent, because closeButton exists only once the designer code
        ' has created it.
        AddHandler closeButton.Click, AddressOf closeButton_Click
    End Sub

    Public Sub PresetText(ByVal name As String)
        ' Replaces the designer's placeholder text with the given tool name.
        completedLabel.Text = String.Format("「{0}」の処理が完了しました。" & vbCrLf _
                                & "「終了」ボタンをクリックしてこのツールを終了させてください。", name)
    End Sub

    Private Sub closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Closes whichever form hosts this control; ParentForm is Nothing if the control isn't
        ' placed on a form.
        ParentForm.Close()
    End Sub

End Class
