' Shows a borderless wait form with a one-pixel border in the brand line color and the current
' brand background. If ShowCloseBox is true when Load runs, it adds an "X" label at the top right
' with a tooltip. The label darkens on hover, greys while pressed, and a left-button release
' closes the form with DialogResult.Abort.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Public Class frmWaitMessage

    Private Sub frmWaitMessage_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'Draws thin line border around the form
        Using borderPen As New Pen(BRAND.THISBRAND_LINECOLOR, 1)
            ' Subtracting one pixel keeps the right and bottom edges on the form's last column and
            ' row instead of one past them.
            e.Graphics.DrawRectangle(borderPen, New Rectangle(New Point(0, 0), Me.Size - New Size(1, 1)))
        End Using
    End Sub

   
    Private WithEvents lblClose As Label
    ''' <summary>
    ''' Only Load reads this, so it must be set before the form is shown.
    ''' </summary>
    Public ShowCloseBox As Boolean

    Private Sub frmWaitMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = BRAND.CurrentBrand.BackGroundColor
        If ShowCloseBox Then
            ttip = New ToolTip
            lblClose = New Label
            With lblClose
                Me.Controls.Add(lblClose)
                .Parent = Me
                .TextAlign = ContentAlignment.MiddleCenter
                .Text = "X"
                .AutoSize = True
                .BackColor = Color.Transparent
                .ForeColor = lblCaption.ForeColor
                .Font = New Font("Arial", 9, FontStyle.Bold)
                ' AutoSize has already sized the label, so for a 300-wide form and a 16-wide
                ' label, x = 300 - 16 - 5 = 279.
                .Location = New Point(Me.Width - .Width - 5, 5)
                .Visible = True
                .BringToFront()
                .Refresh()
            End With
            ttip.SetToolTip(lblClose, LOCAL.Text("TEXT_CLOSE", "Close"))
            ttip.ShowAlways = True
        End If
    End Sub

    Private Sub lblClose_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblClose.MouseMove
        ' Nothing here equals MouseButtons.None, so the hover color applies only while no button
        ' is held and does not overwrite the pressed grey.
        If e.Button = Nothing Then
            lblClose.ForeColor = Color.DarkBlue
        End If
    End Sub

    Private Sub lblClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblClose.MouseLeave
        lblClose.ForeColor = lblCaption.ForeColor
    End Sub

    Private Sub lblClose_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblClose.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            lblClose.ForeColor = Color.LightGray
        End If
    End Sub

    Private Sub lblClose_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblClose.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' The form closes only when the left button is released over the label, not on press.
            DialogResult = Windows.Forms.DialogResult.Abort
            Me.Close()
        End If
    End Sub
End Class
