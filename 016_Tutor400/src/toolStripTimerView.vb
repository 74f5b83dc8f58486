''' <summary>
''' Hosts a ctrlTimerView on a ToolStrip through ToolStripControlHost.
''' </summary>
Public Class toolStripTimerView
Inherits ToolStripControlHost
    Public Sub New(tmrView As ctrlTimerView)
        MyBase.New(tmrView)
    End Sub

End Class
