''' <summary>
''' Shows a license error dialog styled from the shared brand settings and reports the user's choice
''' through DialogResult: OK from the request-license button and Cancel from the exit button. The
''' open-license-manager button gets a shield only on Vista or later.
''' </summary>
Public Class frmLicenseErrrorDialog
  Dim VS As New VistaSecurity

  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub frmLicenseErrrorDialog_Load(ByVal sender As System.Object, _
      ByVal e As System.EventArgs) Handles MyBase.Load
    Me.Icon = APPVIEW.Icon
    Me.BackColor = BRAND.APPBG_COLOR

    ' Uses the system Information icon only when the designer left the picture box empty.
    If Me.picIcon.Image Is Nothing Then
      Me.picIcon.Image = Drawing.Bitmap.FromHicon(System.Drawing.SystemIcons.Information.Handle)
    End If

    Me.pnlBottom.BackColor = BRAND.CurrentBrand.BackGroundColor
    Me.pnlTop.BackColor = pnlBottom.BackColor

    'AddShieldToButton for OpenLicMan Button
    If APPMODEL.OSVersion >= BrandPridelio.TutorCommon.WinOSVersion.Vista Then
      VS.AddShieldToButton(btnOpenLicMan)
    End If
  End Sub

  Private Sub btnRequestLic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRequestLic.Click
    Me.DialogResult = Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub
End Class
