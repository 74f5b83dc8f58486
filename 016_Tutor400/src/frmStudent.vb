''' <summary>
''' Shows one student as a picture with position and name labels beneath, exposing its clsUser
''' through Model and its footprint through StudentWidth and StudentHeight. On load it stacks lblPos
''' under the picture, puts lblName to the right of lblPos, parks the form off screen at -200,-200
''' and takes its size from the model's View, so Model must be set before the form loads.
''' </summary>
Public Class frmStudent

    Private m_oModel As clsUser

    Private fClone As frmStudent

    Public Property Model() As clsUser
        Get
            Return m_oModel
        End Get
        Set(ByVal Value As clsUser)
            m_oModel = Value
        End Set
    End Property

    Public ReadOnly Property StudentWidth() As Long
        Get
            Return picStud.Width
        End Get
    End Property

    Public ReadOnly Property StudentHeight() As Long
        Get
            Return picStud.Height + lblName.Height
        End Get
    End Property

    Private Sub frmStudent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblPos.Top = picStud.Top + picStud.Height
        lblName.Location = New Point(lblPos.Size.Width, lblPos.Location.Y)
        Me.Left = -200
        Me.Top = -200
        Me.Height = Me.Model.View.StudentHeight
        Me.Width = Me.Model.View.StudentWidth

        picStud.BringToFront()
        picStud.Refresh()
    End Sub
End Class
