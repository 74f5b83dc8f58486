''' <summary>
''' The tool window of a running marker. It closes when the state manager reports the marker
''' closed, or when the tutor closes it.
''' </summary>
Public Class frmMarkerTool

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmMarkerTool_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = BRAND.APPBG_COLOR
        Me.Text = LOCAL.Text("MARKER_CAPTION", "Marker")
        lblInfo.Text = LOCAL.Text("MARKER_INFO", "Marker is running")
        btnClose.Text = LOCAL.Text("MARKER_BTN_CLOSE", "Close")
    End Sub

    Friend Sub MarkerClosed()
        Me.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
