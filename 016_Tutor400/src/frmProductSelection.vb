Imports Pridelio.Licensing

''' <summary>
''' Chooses the product to request a licence for, among the product licences the licence service
''' offers. Only the products in that list can be chosen; the first one is checked.
''' </summary>
Public Class frmProductSelection
    Dim VS As New VistaSecurity

    Public Sub New(ByVal prodIds As List(Of SwidResult))
        InitializeComponent()
        Dim offered As New List(Of String)
        If prodIds IsNot Nothing Then
            For Each oSwid As SwidResult In prodIds
                offered.Add(oSwid.SWID)
            Next
        End If
        rb500.Enabled = offered.Contains(CMCCommon.ProductCodes.STUDY_500)
        rb700.Enabled = offered.Contains(CMCCommon.ProductCodes.STUDY_700)
        rb1200.Enabled = offered.Contains(CMCCommon.ProductCodes.STUDY_1200)
        rbPrimary.Enabled = offered.Contains(CMCCommon.ProductCodes.STUDY_PRIMARY)
        For Each rb As RadioButton In New RadioButton() {rb500, rb700, rb1200, rbPrimary}
            If rb.Enabled Then
                rb.Checked = True
                Exit For
            End If
        Next
        btnOK.Enabled = rb500.Enabled Or rb700.Enabled Or rb1200.Enabled Or rbPrimary.Enabled
    End Sub

    Private Sub frmProductSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If APPVIEW IsNot Nothing Then Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR
        If Me.picIcon.Image Is Nothing Then
            Me.picIcon.Image = Drawing.Bitmap.FromHicon(System.Drawing.SystemIcons.Question.Handle)
        End If
        Me.pnlBottom.BackColor = BRAND.CurrentBrand.BackGroundColor
        Me.pnlTop.BackColor = pnlBottom.BackColor
        If APPMODEL.OSVersion >= BrandPridelio.TutorCommon.WinOSVersion.Vista Then
            VS.AddShieldToButton(btnOpenManager)
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
