Public Class clsMenuServer
End Class
