''' <summary>
''' The base of the views that put their own controls and menus on the main window.
''' </summary>
Public MustInherit Class clsMenuServer
End Class
