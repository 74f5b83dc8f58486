Partial Class frmAppView
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblTextLength As System.Windows.Forms.Label
    Friend WithEvents tmrAppStatus As System.Windows.Forms.Timer
    Friend WithEvents mnuStreamCD As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAskStudNames As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRestart As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSubRestart As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRestartAndSelect As System.Windows.Forms.MenuItem

End Class
