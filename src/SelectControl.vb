''' <summary>
''' Wizard page offering an import or export choice. Checking either radio button enables the next
''' button, which passes this page to the hosting MainWizardForm's NextPage, while the close button
''' closes the hosting form.
''' </summary>
Public Class SelectControl

#Region "Fields"

    'The specific property of inheritance class
    Protected _first As Boolean = False

#End Region

#Region "Property"

    Public Property ConnectionString() As String = String.Empty

#End Region

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
        ' Wired after InitializeComponent, since the buttons exist only once it has run.
        AddHandler closeButton.Click, AddressOf closeButton_Click
        AddHandler nextButton.Click, AddressOf nextButton_Click
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub selectRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles importRadioButton.CheckedChanged, _
                                                                                                              exportRadioButton.CheckedChanged
        ' Nothing here disables it again, so after either choice it stays enabled.
        nextButton.Enabled = True
    End Sub

    Private Sub nextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' DirectCast throws if this page is hosted on any form other than a MainWizardForm.
        DirectCast(ParentForm, MainWizardForm).NextPage(Me)
    End Sub

    Private Sub closeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ParentForm.Close()
    End Sub

#End Region

End Class
