Partial Class frmSessionFiles
    Inherits System.Windows.Forms.Form

    Private WithEvents btnPlayerPreview As CmdButton.CmdButton

End Class
