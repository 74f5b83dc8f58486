''' <summary>
''' The Tools menu's Block applications and Program launch: each opens its window on the whole
''' class, whose target list then picks a session or a student.
''' </summary>
Partial Public Class frmAppView

    Friend WithEvents mnuFilePrgView As MenuItem

    Private Sub AddProgramMenuItems(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        mnuBlockAppView = New MenuItem(LOCAL.Text("BLAPP_CAPTION", "Block applications") & "...")
        mnuFilePrgView = New MenuItem(LOCAL.Text("PRGLAUNCH_TITLE", "Program launch") & "...")
        cmnuTools.MenuItems.Add(mnuAdmin.Index, mnuBlockAppView)
        cmnuTools.MenuItems.Add(mnuAdmin.Index, mnuFilePrgView)
    End Sub

    Private Sub mnuBlockAppView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBlockAppView.Click
        Model.BlockAppTarget = MySTM.Classroom
    End Sub

    Private Sub mnuFilePrgView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFilePrgView.Click
        Model.FilePrgTarget = MySTM.Classroom
    End Sub

End Class
