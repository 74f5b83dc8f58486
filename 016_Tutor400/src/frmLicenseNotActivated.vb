''' <summary>
''' A dialog telling the user the license is not activated. At load it stacks the title, info text,
''' panel and buttons beneath the icon and sizes the form to fit. The clicked button is reported to
''' the caller through DialogResult.
''' </summary>
Public Class frmLicenseNotActivated

#Region "Constructor - Destructor"


    Public Sub New()

        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Each control is placed relative to the one above it, so these steps must keep their order.
    ''' </summary>
    Private Sub frmMessageBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = APPVIEW.Icon
        Me.picIcon.Image = Bitmap.FromHicon(SystemIcons.Information.Handle)
        Me.pnlClose.BackColor = Color.Transparent
        Me.BackColor = BRAND.CurrentBrand.BackGroundColor

        With Me.lblTitle
            ' The title starts 20 pixels right of the icon, level with its top, and fills the
            ' width less a 10-pixel margin.
            .Location = New Point(Me.picIcon.Left + Me.picIcon.Width + 20, Me.picIcon.Top)
            .Size = New Size(Me.Width - .Left - 10, Me.picIcon.Height - 10)
            .Visible = True
        End With

        With Me.lblInfo
            .Location = New System.Drawing.Point(Me.lblTitle.Left, Me.lblTitle.Top + Me.lblTitle.Height)
            .Size = New System.Drawing.Size(Me.lblTitle.Width, 85)
        End With

        ' The panel reaches 20 pixels below the info label, so the buttons sit under it.
        Me.pnlClose.Height = Me.lblInfo.Height + Me.lblInfo.Top + 20

        Me.btnUseWithoutLicense.Location = New System.Drawing.Point(Me.Width - Me.btnUseWithoutLicense.Width - 20, Me.pnlClose.Top + Me.pnlClose.Height + 10)
        Me.btnActivate.Location = New System.Drawing.Point(20, Me.pnlClose.Top + Me.pnlClose.Height + 10)

        ' The form ends 40 pixels below the buttons.
        Me.Height = Me.btnUseWithoutLicense.Top + Me.btnUseWithoutLicense.Height + 40

    End Sub

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        ' Cancel stands for the choice to activate.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub btnUseWithOutLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUseWithoutLicense.Click
        ' OK means the user continues without a license.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
