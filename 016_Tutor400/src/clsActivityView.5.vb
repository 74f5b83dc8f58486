Partial Public MustInherit Class clsActivityView
    Protected WithEvents btnEndActivity As CmdButton.CmdButton
    Public Overridable Sub Initialize()
    End Sub
    Friend Overridable Sub CultureChanged()
    End Sub
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
    End Sub
    Friend Overridable Sub AudioSourceChanged()
    End Sub
End Class
