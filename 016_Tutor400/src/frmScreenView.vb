''' <summary>
''' The docked view control is created and configured by InitializeComponent.
''' </summary>
Public Class frmScreenView

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

End Class
