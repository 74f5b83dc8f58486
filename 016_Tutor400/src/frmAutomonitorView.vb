Imports BrandPridelio.TutorCommon

''' <summary>
''' Monitors the screens of the chosen students in one window. One student is monitored at a
''' time, as the model's monitored student; autoscan moves on to the next one every autoscan
''' interval, in the autoscan order of the preferences.
''' </summary>
Public Class frmAutomonitorView

    Public Property Model As clsAppModel
    Public Property FirstExecution As Boolean
    Private m_iStretchMode As RemoteStretchMode
    Private m_oUsers As New List(Of clsUser)
    Private m_oCurrent As clsUser

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property StretchMode As RemoteStretchMode
        Get
            Return m_iStretchMode
        End Get
        Set(ByVal value As RemoteStretchMode)
            m_iStretchMode = value
            RemoteView.SizeMode = If(value = RemoteStretchMode.Stretch, PictureBoxSizeMode.StretchImage, PictureBoxSizeMode.Normal)
        End Set
    End Property

    Private Sub frmAutomonitorView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = APPVIEW.Icon
        pnlTop.BackColor = BRAND.CurrentBrand.BackGroundColor
        If FirstExecution Then
            Me.Location = New Point(APPVIEW.Left + 100, APPVIEW.Top + 100)
        End If
        chkAutoscan.Checked = True
        CultureChanged()
    End Sub

    Friend Sub CultureChanged()
        Me.Text = LOCAL.Text("MONITOR_CAPTION", "Monitor")
        chkAutoscan.Text = LOCAL.Text("MONITOR_CHK_AUTOSCAN", "Autoscan")
        UpdateStudentText()
    End Sub

    ''' <summary>
    ''' Makes sure the view has its window before a screen is passed to it.
    ''' </summary>
    Friend Sub PassingHandle()
        If Not RemoteView.IsHandleCreated Then RemoteView.CreateControl()
    End Sub

    Friend Sub UserScreenSizeInfo(ByVal oUser As clsUser)
        If oUser Is m_oCurrent Then
            StretchMode = m_iStretchMode
            UpdateStudentText()
        End If
    End Sub

    Friend Sub MonitoredUserAdd(ByVal oStud As clsUser)
        If Not m_oUsers.Contains(oStud) Then m_oUsers.Add(oStud)
    End Sub

    Friend Sub MonitoredUserRemove(ByVal oStud As clsUser)
        If Not m_oUsers.Remove(oStud) Then Return
        If oStud Is m_oCurrent Then
            m_oCurrent = Nothing
            If m_oUsers.Count = 0 Then
                tmrAutoscan.Enabled = False
                APPMODEL.MonitoredStudent = Nothing
                UpdateStudentText()
            Else
                ShowNext(1)
            End If
        End If
    End Sub

    Friend Sub MonitoredUsersRemoveAll()
        tmrAutoscan.Enabled = False
        m_oUsers.Clear()
    End Sub

    ''' <summary>
    ''' Puts the students in the autoscan order and monitors the first; with more than one,
    ''' autoscan runs.
    ''' </summary>
    Friend Sub MonitoringStart()
        Dim oList As New SortedList(Of String, clsUser)
        For Each oStud As clsUser In m_oUsers
            oList.Add(oStud.ID.ToString, oStud)
        Next
        Dim oSorted As SortedList(Of String, clsUser) = Sort_UsersList(oList, CType(APPMODEL.TutorPreference.AutoScanOrder, UserSortMode))
        If oSorted.Count = m_oUsers.Count Then m_oUsers = New List(Of clsUser)(oSorted.Values)
        m_oCurrent = Nothing
        ShowNext(1)
    End Sub

    ''' <summary>
    ''' Remote control of one student: autoscan stops on that student and the view passes the
    ''' tutor's mouse and keyboard on.
    ''' </summary>
    Friend Sub RemoteControlStart(ByVal oUser As clsUser)
        MonitoredUserAdd(oUser)
        chkAutoscan.Checked = False
        ShowUser(oUser)
        RemoteView.CaptureInputs = True
    End Sub

    Private Sub ShowNext(ByVal iStep As Integer)
        If m_oUsers.Count = 0 Then Return
        Dim i As Integer = m_oUsers.IndexOf(m_oCurrent)
        If i < 0 Then
            i = 0
        Else
            i = (i + iStep + m_oUsers.Count) Mod m_oUsers.Count
        End If
        ShowUser(m_oUsers(i))
    End Sub

    Private Sub ShowUser(ByVal oUser As clsUser)
        RemoteView.CaptureInputs = False
        m_oCurrent = oUser
        If APPMODEL.MonitoredStudent IsNot oUser Then APPMODEL.MonitoredStudent = oUser
        UpdateStudentText()
        UpdateTimer()
    End Sub

    Private Sub UpdateTimer()
        tmrAutoscan.Enabled = False
        If chkAutoscan.Checked AndAlso m_oUsers.Count > 1 Then
            tmrAutoscan.Interval = Math.Max(1, APPMODEL.TutorPreference.AutoScanInterval) * 1000
            tmrAutoscan.Enabled = True
        End If
    End Sub

    Private Sub UpdateStudentText()
        If m_oCurrent Is Nothing Then
            lblStudent.Text = ""
        Else
            lblStudent.Text = m_oCurrent.Name & "  (" & (m_oUsers.IndexOf(m_oCurrent) + 1).ToString & " / " & m_oUsers.Count.ToString & ")"
        End If
        btnPrevious.Enabled = m_oUsers.Count > 1
        btnNext.Enabled = m_oUsers.Count > 1
    End Sub

    Private Sub tmrAutoscan_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAutoscan.Tick
        ShowNext(1)
    End Sub

    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ShowNext(1)
    End Sub

    Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        ShowNext(-1)
    End Sub

    Private Sub chkAutoscan_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoscan.CheckedChanged
        UpdateTimer()
    End Sub

    Private Sub frmAutomonitorView_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        tmrAutoscan.Enabled = False
        If m_oCurrent IsNot Nothing AndAlso APPMODEL.MonitoredStudent Is m_oCurrent Then APPMODEL.MonitoredStudent = Nothing
    End Sub

End Class
