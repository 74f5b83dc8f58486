''' <summary>
''' The start-up screen: the application's name, version and licence holder, shown while the
''' tutor connects. The application model shows and closes it.
''' </summary>
Public Class frmSplashScreen

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property LicUser As String
        Get
            Return lblLicUser.Tag?.ToString
        End Get
        Set(ByVal value As String)
            lblLicUser.Tag = value
            If String.IsNullOrEmpty(value) Then
                lblLicUser.Text = ""
            Else
                lblLicUser.Text = LOCAL.Text("SPLASH_LICENSED_TO", "Licensed to:") & " " & value
            End If
        End Set
    End Property

    Private Sub frmSplashScreen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = BRAND.CurrentBrand.BackGroundColor
        Me.Text = BRAND.THISAPPLICATION_NAME
        lblAppName.Text = BRAND.THISAPPLICATION_NAME
        lblVersion.Text = LOCAL.Text("SPLASH_VERSION", "Version") & " " & RegLOCALMACHINE.InstallVersion
        lblStatus.Text = LOCAL.Text("APP_STATUS_STARTING", "Starting...")
    End Sub

End Class
