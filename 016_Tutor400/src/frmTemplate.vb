' A dialog form that, on load, takes its icon and colours from the application view and brand
' settings, fills its captions through CultureChanged, and closes with an OK result when Close is
' clicked.
Option Strict Off
Option Explicit On

Public Class frmTemplate

	Private Sub frmForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Icon = APPVIEW.Icon
		BackColor = BRAND.APPBG_COLOR
		pnlBottom.BackColor = BRAND.CurrentBrand.BackGroundColor
		' The top panel copies the colour just given to the bottom panel, so both panels always
		' match.
		pnlTop.BackColor = pnlBottom.BackColor
		CultureChanged()
	End Sub

	Private Sub btClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
		DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Public Sub CultureChanged()
		Text = LOCAL.Text("", "")
        btnClose.Text = LOCAL.Text("", "Close")
        lblTitle.Text = LOCAL.Text("", "")
        lblInfoText.Text = LOCAL.Text("", "")
    End Sub

End Class
