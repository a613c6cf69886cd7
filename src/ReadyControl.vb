''' <summary>
''' Wizard page whose label announces that a named task is ready, with buttons that pass this page
''' to the parent MainWizardForm to move forward or back, or close that form.
''' </summary>
Public Class ReadyControl

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
        ' Must follow InitializeComponent, which creates the buttons these handlers attach to.
        AddHandler nextButton.Click, AddressOf nextButton_Click
        AddHandler previousButton.Click, AddressOf previousButton_Click
        AddHandler closeButton.Click, AddressOf closeButton_Click
    End Sub

#End Region

#Region "Public Method"

    ''' <summary>
    ''' Rewrites the whole label, replacing the designer's @@@ placeholder with name inside the
    ''' brackets.
    ''' </summary>
    Public Sub PresetText(ByVal name As String)
        readyLabel.Text = String.Format("「{0}」の準備が整いました。" + vbCrLf + "「開始」ボタンをクリックすると処理を開始します。", name)
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub nextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Passing Me tells the wizard which page is current; DirectCast throws if the parent form
        ' is not a MainWizardForm.
        DirectCast(ParentForm, MainWizardForm).NextPage(Me)
    End Sub

    Private Sub previousButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        DirectCast(ParentForm, MainWizardForm).PreviousPage(Me)
    End Sub

    Private Sub closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ParentForm.Close()
    End Sub

#End Region

End Class
