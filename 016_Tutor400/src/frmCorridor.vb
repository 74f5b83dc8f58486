''' <summary>
''' The corridor: students whose workstations have joined the corridor but not the class. The
''' tutor accepts them into the active session; each one accepted gets an icon in the class
''' layout and is moved from the corridor to the classroom through the state manager.
''' </summary>
Public Class frmCorridor

    Private Shared m_iLastID As Integer
    Private m_iTotalLicenses As Integer = -1
    Private m_iAvailableLicenses As Integer = -1

    Public Property Controller As clsSTMController

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A student ID used by no student of any session, and by none handed out before, so
    ''' successive calls give different IDs even before the students are added.
    ''' </summary>
    Public Shared Function GetUniqueID() As Integer
        For Each oSes As clsSession In APPMODEL.Sessions.Values
            For Each oStud As clsUser In oSes.Users.Values
                If oStud.ID > m_iLastID Then m_iLastID = oStud.ID
            Next
        Next
        For Each oStud As clsUser In APPMODEL.UsersList.Values
            If oStud.ID > m_iLastID Then m_iLastID = oStud.ID
        Next
        m_iLastID += 1
        Return m_iLastID
    End Function

    Private Sub frmCorridor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = APPVIEW.Icon
        Me.BackColor = BRAND.APPBG_COLOR
        pnlBottom.BackColor = BRAND.CurrentBrand.BackGroundColor
        CultureChanged()
        UpdateButtons()
    End Sub

    Friend Sub CultureChanged()
        Me.Text = LOCAL.Text("CORRIDOR_CAPTION", "Corridor")
        lblInfo.Text = LOCAL.Text("CORRIDOR_INFO", "Students waiting in the corridor. Select the students to accept into the active session.")
        colName.Text = LOCAL.Text("CORRIDOR_COL_NAME", "Name")
        colComputer.Text = LOCAL.Text("CORRIDOR_COL_COMPUTER", "Computer")
        colLogin.Text = LOCAL.Text("CORRIDOR_COL_LOGIN", "Login name")
        btnAccept.Text = LOCAL.Text("CORRIDOR_BTN_ACCEPT", "Accept selected")
        btnAcceptAll.Text = LOCAL.Text("CORRIDOR_BTN_ACCEPT_ALL", "Accept all")
        btnClose.Text = LOCAL.Text("CORRIDOR_BTN_CLOSE", "Close")
        UpdateLicenseText()
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the controller's corridor students.
    ''' </summary>
    Public Sub UpdateList()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf UpdateList))
            Return
        End If
        lstStudents.Items.Clear()
        For Each oEntry As DictionaryEntry In Controller.CorridorStudents
            AddItem(CStr(oEntry.Key), CType(oEntry.Value, clsUser))
        Next
        UpdateButtons()
    End Sub

    Public Sub AddStudentToList(ByVal sKey As String, ByVal oUser As clsUser)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String, clsUser)(AddressOf AddStudentToList), sKey, oUser)
            Return
        End If
        If Not lstStudents.Items.ContainsKey(sKey) Then AddItem(sKey, oUser)
        UpdateButtons()
    End Sub

    Public Sub RemoveStudentFromList(ByVal sKey As String)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf RemoveStudentFromList), sKey)
            Return
        End If
        lstStudents.Items.RemoveByKey(sKey)
        UpdateButtons()
    End Sub

    Private Sub AddItem(ByVal sKey As String, ByVal oUser As clsUser)
        Dim sName As String = oUser.Name
        If String.IsNullOrEmpty(sName) Then sName = oUser.ComputerName
        Dim li As New ListViewItem(New String() {sName, oUser.ComputerName, oUser.LoginName})
        li.Name = sKey
        li.Tag = oUser
        lstStudents.Items.Add(li)
    End Sub

    ''' <summary>
    ''' Asks the licence service again for the free seats; its answer comes back through
    ''' LicenseUsersCountChanged.
    ''' </summary>
    Public Sub CheckLicenseInfo()
        Controller.RequestLicenseCount()
    End Sub

    Public Sub LicenseUsersCountChanged(ByVal iTotal As Integer, ByVal iAvailable As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Integer, Integer)(AddressOf LicenseUsersCountChanged), iTotal, iAvailable)
            Return
        End If
        m_iTotalLicenses = iTotal
        m_iAvailableLicenses = iAvailable
        UpdateLicenseText()
    End Sub

    Private Sub UpdateLicenseText()
        If m_iTotalLicenses < 0 Then
            lblLicense.Text = ""
        Else
            lblLicense.Text = LOCAL.Text("CORRIDOR_LICENSES", "Student licenses free:") & " " & m_iAvailableLicenses.ToString & " / " & m_iTotalLicenses.ToString
        End If
    End Sub

    Private Sub UpdateButtons()
        btnAccept.Enabled = lstStudents.SelectedItems.Count > 0
        btnAcceptAll.Enabled = lstStudents.Items.Count > 0
        If APPVIEW IsNot Nothing Then APPVIEW.UpdateCorridorLinkForeColor()
    End Sub

    ''' <summary>
    ''' A student the class layout does not hold yet gets an ID, a free place and an icon in the
    ''' active session first. Each is then moved to the classroom, where the join accepts it.
    ''' </summary>
    Private Sub AcceptStudents(ByVal items As IList)
        Dim oUsers As New List(Of clsUser)
        For Each li As ListViewItem In items
            oUsers.Add(CType(li.Tag, clsUser))
        Next
        For Each oUser As clsUser In oUsers
            If Not clsAppController.VerifyClientCount() Then Exit For
            If Not APPMODEL.UsersList.ContainsValue(oUser) Then
                oUser.ID = GetUniqueID()
                oUser.Location = APPMODEL.Controller.GetFreeClassroomPoint
                APPMODEL.ActiveSession.Controller.StudentAdd(oUser)
                oUser.Initialize()
                APPMODEL.SaveClassfile = True
            End If
            APPLOG.WriteLine("Student accepted from corridor  ID: " & oUser.ID.ToString & "  " & oUser.STMUser.ToString)
            oUser.JoinRequestTime = DateAndTime.Now.Ticks
            MySTM.ChangeStudentClassroom(oUser.STMUser, MySTM.Corridor, MySTM.Classroom)
        Next
    End Sub

    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        AcceptStudents(lstStudents.SelectedItems)
    End Sub

    Private Sub btnAcceptAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAcceptAll.Click
        AcceptStudents(lstStudents.Items)
    End Sub

    Private Sub lstStudents_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstStudents.DoubleClick
        AcceptStudents(lstStudents.SelectedItems)
    End Sub

    Private Sub lstStudents_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstStudents.SelectedIndexChanged
        UpdateButtons()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Controller.CorridorHidden = True
    End Sub

    ''' <summary>
    ''' The corridor lives as long as the controller: closing it by the user only hides it.
    ''' </summary>
    Private Sub frmCorridor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Controller.CorridorHidden = True
        End If
    End Sub

End Class
