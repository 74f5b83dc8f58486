Namespace Brand
Partial Public Class frmImages
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent loads every skin image and image list from the form's resources.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
End Namespace
