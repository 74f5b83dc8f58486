Partial Public Class frmSystemTest
    Inherits System.Windows.Forms.Form

End Class
