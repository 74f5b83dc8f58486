''' <summary>
''' The Tools menu's Block applications (mnuBlockAppView): it opens its window on the whole class,
''' whose target list then picks a session or a student.
''' </summary>
Partial Public Class frmAppView

    Private Sub AddProgramMenuItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        mnuBlockAppView = New MenuItem(LOCAL.Text("BLAPP_CAPTION", "Block applications") & "...")
        cmnuTools.MenuItems.Add(mnuAdmin.Index, mnuBlockAppView)
    End Sub

    Private Sub mnuBlockAppView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBlockAppView.Click
        Model.BlockAppTarget = MySTM.Classroom
    End Sub

End Class
