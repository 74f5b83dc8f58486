Namespace BrandPridelio
Partial Public Class frmImages

    ''' <summary>
    ''' Builds every picture and image list, which stay Nothing until this runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
End Namespace
