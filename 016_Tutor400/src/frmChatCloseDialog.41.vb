''' <summary>
''' The dialog's controls come from InitializeComponent, which nothing else calls.
''' </summary>
Partial Class frmChatCloseDialog

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
