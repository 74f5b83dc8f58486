''' <summary>
''' A themed confirmation dialog that lays itself out at load time: the icon falls back to the
''' system Information icon, the Title and Info labels are stacked beside it, and the panel and form
''' heights follow from where Info ends. Each button sets DialogResult and then closes the form.
''' </summary>
Public Class VistaDialog
    Private Sub Dialog1_Load(sender As Object, e As EventArgs) Handles Me.Load
        pnlTop.BackColor = Color.Transparent
        BackColor = BRAND.CurrentBrand.BackGroundColor

        If (picIcon.Image Is Nothing) Then
            picIcon.Image = System.Drawing.Bitmap.FromHicon(System.Drawing.SystemIcons.Information.Handle)
        End If

        Title.Location = New Point(picIcon.Left + picIcon.Width + 5, picIcon.Top + 5)
        ' Title stretches to its parent's right edge, leaving a 5-pixel margin.
        Title.Width = Title.Parent.Width - Title.Left - 5

        Info.Location = New Point(Title.Left, Title.Top + Title.Height)
        Info.Width = Title.Width

        btnOK.BackColor = SystemColors.ControlLight
        btnCancel.BackColor = btnOK.BackColor

        ' Both heights come from Info's bottom edge, so Info must be placed before these lines
        ' run.
        pnlTop.Height = Info.Top + Info.Height + 15
        Me.Height = pnlTop.Top + pnlTop.Height + 70
    End Sub

    ''' <summary>
    ''' Sets the DialogResult to OK
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Sets the DialogResult to CANCEL
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
