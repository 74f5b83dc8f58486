''' <summary>
''' A message with a title and an optional "don't show again" box. OK returns OK, or Abort when
''' the box is checked, so the caller can stop showing the message.
''' </summary>
Public Class frmMessageBox

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmMessageBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If APPVIEW IsNot Nothing Then Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR
        If Me.picIcon.Image Is Nothing Then
            Me.picIcon.Image = Drawing.Bitmap.FromHicon(System.Drawing.SystemIcons.Information.Handle)
        End If
        Me.pnlBottom.BackColor = BRAND.CurrentBrand.BackGroundColor
        Me.pnlTop.BackColor = pnlBottom.BackColor
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If chkDontAsk.Visible AndAlso chkDontAsk.Checked Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
        Me.Close()
    End Sub

End Class
