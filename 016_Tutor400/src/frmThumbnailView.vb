''' <summary>
''' Shows the thumbnails of the students of the viewed sessions, or of the whole classroom, in a
''' window of their own: one tile per student, with the student's latest thumbnail and name.
''' </summary>
Public Class frmThumbnailView

    ''' <summary>
    ''' The sessions whose thumbnails are shown, keyed by session ID.
    ''' </summary>
    Public ViewedSessions As New SortedList

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmThumbnailView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = APPVIEW.Icon
        flpThumbnails.BackColor = BRAND.CLASSROOM_BACK_COLOR
        CultureChanged()
    End Sub

    Friend Sub CultureChanged()
        Me.Text = LOCAL.Text("THUMBWIN_CAPTION", "Thumbnails")
    End Sub

    ''' <summary>
    ''' Starts or stops the thumbnails of a session, of the whole classroom or of one student, and
    ''' adds or removes their tiles.
    ''' </summary>
    Public Sub ThumbnailToTarget(ByVal target As Object, ByVal start As Boolean)
        Dim oStudents As New List(Of clsUser)
        If TypeOf target Is clsUser Then
            oStudents.Add(CType(target, clsUser))
            MySTM.ThumbNail(CType(target, clsUser), MYWORKSTATION, start)
        ElseIf TypeOf target Is clsSession Then
            Dim oSes As clsSession = CType(target, clsSession)
            SetSessionViewed(oSes, start)
            oStudents.AddRange(oSes.Controller.GetAcceptedUsers.Values)
            MySTM.ThumbNail(oSes, MYWORKSTATION, start, False)
        Else
            For Each oSes As clsSession In APPMODEL.Sessions.Values
                SetSessionViewed(oSes, start)
                oStudents.AddRange(oSes.Controller.GetAcceptedUsers.Values)
            Next
            MySTM.ThumbNail(CType(target, STM.Objects.IClassRoom), MYWORKSTATION, start, False)
        End If

        flpThumbnails.SuspendLayout()
        For Each oStud As clsUser In oStudents
            If start Then
                AddTile(oStud)
            Else
                Dim tiles() As Control = flpThumbnails.Controls.Find(oStud.ID.ToString, False)
                For Each tile As Control In tiles
                    flpThumbnails.Controls.Remove(tile)
                    tile.Dispose()
                Next
            End If
        Next
        flpThumbnails.ResumeLayout()
    End Sub

    Private Sub SetSessionViewed(ByVal oSes As clsSession, ByVal bViewed As Boolean)
        If bViewed Then
            If Not ViewedSessions.ContainsKey(oSes.ID.ToString) Then ViewedSessions.Add(oSes.ID.ToString, oSes)
        Else
            ViewedSessions.Remove(oSes.ID.ToString)
        End If
    End Sub

    Private Sub AddTile(ByVal oStud As clsUser)
        If flpThumbnails.Controls.ContainsKey(oStud.ID.ToString) Then Return
        Dim tile As New Panel With {.Name = oStud.ID.ToString, .Size = APPMODEL.TutorPreference.ThumbNailSizeThumbView, .Tag = oStud}
        Dim lbl As New Label With {.Dock = DockStyle.Bottom, .Height = 16, .Text = oStud.Name, .TextAlign = ContentAlignment.MiddleCenter, .ForeColor = BRAND.APPTEXT_COLOR}
        Dim pic As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .BackColor = Color.Black}
        tile.Controls.Add(pic)
        tile.Controls.Add(lbl)
        flpThumbnails.Controls.Add(tile)
        SetImageToView(oStud)
    End Sub

    ''' <summary>
    ''' Shows the student's latest thumbnail, the one its classroom icon shows, in its tile.
    ''' </summary>
    Public Sub SetImageToView(ByVal oStud As clsUser)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of clsUser)(AddressOf SetImageToView), oStud)
            Return
        End If
        Dim tiles() As Control = flpThumbnails.Controls.Find(oStud.ID.ToString, False)
        If tiles.Length = 0 OrElse oStud.View Is Nothing Then Return
        CType(tiles(0).Controls(0), PictureBox).Image = oStud.View.picStud.Image
    End Sub

End Class
