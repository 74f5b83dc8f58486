''' <summary>
''' Help > About: the application's name, version, maker and licence holder. Closing it clears
''' the model's AboutView, and the controller disposes it.
''' </summary>
Public Class frmAbout

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR
        picIcon.Image = APPVIEW.Icon.ToBitmap
        Me.Text = LOCAL.Text("ABOUT_CAPTION", "About") & " " & BRAND.THISAPPLICATION_NAME
        lblAppName.Text = BRAND.THISAPPLICATION_NAME
        lblVersion.Text = LOCAL.Text("ABOUT_VERSION", "Version") & " " & RegLOCALMACHINE.InstallVersion
        lblCompany.Text = BRAND.THISCOMPANY_NAME
        If APPMODEL.License.LicInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(APPMODEL.License.LicInfo.LicenseUser) Then
            lblLicUser.Text = LOCAL.Text("ABOUT_LICENSED_TO", "Licensed to:") & " " & APPMODEL.License.LicInfo.LicenseUser
        Else
            lblLicUser.Text = ""
        End If
        btnClose.Text = LOCAL.Text("ABOUT_BTN_CLOSE", "Close")
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        APPMODEL.AboutView = False
    End Sub

    Private Sub frmAbout_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            APPMODEL.AboutView = False
        End If
    End Sub

End Class
