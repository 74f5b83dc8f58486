' Runs the tutor side of an oral test with three parts (retelling, impromptu speech and dialogue),
' which unlock only after two prerequisites: a valid, unique 14-character test ID from every
' accepted student, and institute details entered by the tutor. Button handlers and the
' StudentIDChanged callback all feed ChangeTestState. That method updates the panels, sends
' students hashtable messages through SendStateChangeInfoToStudent, and opens the shared
' frmTEMView modally for each part. m_TEMInfo carries settings and progress between the view, the
' session and the database controller. m_CurrentState lets view events raised during a modal part
' know which part is running. For the dialogue part, students are paired into closed STM sessions,
' which RemoveAllSTMGroups deletes after the part and on dispose.
Imports System.Globalization
Imports System.Collections.Generic
Imports System.IO


''' <summary>
''' Builds on clsActivityView: this class lays out or disposes base members such as picActBG, the
''' media source caption, combo and controls, the top and bottom text labels, and btnStartActivity
''' and btnEndActivity. It overrides Initialize, Dispose, CultureChanged, ConnectionChanged and
''' StudentIDChanged.
''' </summary>
Public Class clsTEM4ActivityView
    Inherits clsActivityView

#Region " Variables "
    'BEGIN_SCREENFIELDS
    Private pnlPrereqBG As New System.Windows.Forms.Panel
    Private pnlPrereq As New System.Windows.Forms.Panel
    Private pnlTestBG As New System.Windows.Forms.Panel
    Private pnlTest As New System.Windows.Forms.Panel
    Private lblPrereqTitle As New System.Windows.Forms.Label
    Private lblTestTitle As New System.Windows.Forms.Label
    Private lblIdentification As New System.Windows.Forms.Label
    Private lblRetell As New System.Windows.Forms.Label
    Private lblImpromptu As New System.Windows.Forms.Label
    Private lblDialog As New System.Windows.Forms.Label
    Private WithEvents btnStudID As New CmdButton.CmdButton
    Private WithEvents btnInstituteID As New CmdButton.CmdButton
    Private WithEvents btnRetell As New CmdButton.CmdButton
    Private WithEvents btnImpromptu As New CmdButton.CmdButton
    Private WithEvents btnDialog As New CmdButton.CmdButton
    'END_SCREENFIELDS

    Private m_CurrentState As GUICommon.TEMActivity.TestState = 0
    ''' <summary>
    ''' Test settings and progress shared with fTEMView. It is copied into Session.TEMInfo after
    ''' each completed part, and read for timings, the collection folder and the institute name.
    ''' </summary>
    Private m_TEMInfo As New clsTEMInfo
    ''' <summary>
    ''' Localized placeholder written into each student's TestID while a reply is awaited.
    ''' IsIDsCleared and IsIDsReady treat a TestID equal to it as not yet entered.
    ''' </summary>
    Private m_sEnteringText As String = ""
    ''' <summary>
    ''' Becomes True only after the institute view was confirmed, the collection folder created and
    ''' the database initialized. IsPrerequisitesReady requires it.
    ''' </summary>
    Private m_bInstituteInfoOK As Boolean
    ''' <summary>
    ''' True makes the next request overwrite every TestID with the placeholder and ask all
    ''' students. False re-asks only students whose ID is missing, pending or duplicated.
    ''' </summary>
    Private m_bAskFromAll As Boolean = True

    'for duplicate IDs
    Private DuplicateStudIDCollection As New SortedList
    Private oMySession As clsSession
    ''' <summary>
    ''' Numbers the pair labels. It is reset to 0 together with the groups, so each dialogue starts
    ''' again at Pair 1.
    ''' </summary>
    Private m_iGroupLabelCounter As Integer
    ''' <summary>
    ''' Groups created by this activity, keyed by group ID string. RemoveAllSTMGroups walks only
    ''' these, not every entry in APPMODEL.Groups.
    ''' </summary>
    Private myGroups As New SortedList
    ''' <summary>
    ''' Initialized with the collection folder when the institute step is confirmed. It receives one
    ''' record per participant and one institute record after a confirmed dialogue.
    ''' </summary>
    Private m_DB As New clsTEMDbController
    ''' <summary>
    ''' One modal view reused for the institute step and all three parts. It is created on first
    ''' use, and its DocumentStateChanged and PlayerCommandChanged events drive student
    ''' notifications and session playback.
    ''' </summary>
    Private WithEvents fTEMView As frmTEMView
#End Region

#Region "Init & Dispose"
    ''' <summary>
    ''' Stacks two boxes on picActBG: prerequisites on top and the test parts below. Each box is a
    ''' background panel holding a docked title and an inner panel; inner heights are computed from
    ''' their last child so each box fits its content.
    ''' </summary>
    Public Overrides Sub Initialize()
        MyBase.Initialize()

        'BEGIN_SCREENINIT
        Me.lblTopline1.Visible = False
        Me.lblTopline2.Visible = False
        Me.lblBottomLine1.Visible = False
        Me.lblBottomLine2.Visible = False

        ' Starts at 350 pixels high and is shrunk to fit the inner panel once all children are
        ' placed.
        With Me.pnlPrereqBG
            .Parent = Me.picActBG
            .Location = New Point(0, 10)
            .Size = New Size(.Parent.Width, 350)
            .BackColor = Me.picMediaControlsBG.BackColor
        End With
        With Me.lblPrereqTitle
            .Parent = Me.pnlPrereqBG
            .Dock = DockStyle.Top
            .TextAlign = ContentAlignment.MiddleCenter
            .Font = New Font("Microsoft Sans Serif", 8.0!, FontStyle.Bold)
        End With

        ' Offset by one pixel and two pixels narrower than its parent, leaving a one-pixel strip
        ' of the background panel's colour on each side.
        With Me.pnlPrereq
            .Parent = Me.pnlPrereqBG
            .Location = New Point(1, Me.lblPrereqTitle.Height + 1)
            .Width = .Parent.Width - 2
            .BackColor = Session.View.picSesBG.BackColor
        End With

        With Me.lblIdentification
            .Parent = Me.pnlPrereq
            .Location = New Point(21, 5)
            .TextAlign = ContentAlignment.BottomLeft
        End With

        ' A StatePress toggle. btnStudID_ButtonMouseClick reads its pressed state to choose
        ' between starting and stopping the ID request.
        With Me.btnStudID
            .Parent = Me.pnlPrereq
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.StatePress
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 78
            .ButtonIconLocation = New Point(.ButtonIconLocation.X, 2)
            .Location = New Point(Me.lblIdentification.Left, Me.lblIdentification.Top + Me.lblIdentification.Height + 3)
        End With
        With Me.btnInstituteID
            .Parent = Me.pnlPrereq
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.StatePress
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 78
            .ButtonIconLocation = New Point(btnStudID.ButtonIconLocation.X, 2)
            .Location = New Point(btnStudID.Left, btnStudID.Top + btnStudID.Height + 5)
        End With
        ' The base class's media source caption, combo and control strip are moved into the
        ' prerequisites panel and hidden. The institute step later shows the caption and combo.
        With Me.lblMediaSourceCaption
            .Parent = Me.pnlPrereq
            .Location = New Point(btnInstituteID.Left, btnInstituteID.Top + btnInstituteID.Height + 15)
            .TextAlign = ContentAlignment.BottomLeft
            .Visible = False
        End With

        With Me.cboxMediaSources
            .Parent = Me.pnlPrereq
            .Location = New Point(Me.lblMediaSourceCaption.Left, Me.lblMediaSourceCaption.Top + Me.lblMediaSourceCaption.Height + 3)
            .Width = Me.btnInstituteID.Width
            .Visible = False
        End With

        With Me.picMediaControlsBG
            .Parent = Me.pnlPrereq
            .Location = New Point(0, Me.cboxMediaSources.Top + Me.cboxMediaSources.Height + 5)
            .Width = .Parent.Width - 2
            .Visible = False
        End With
        ' The height includes the hidden media controls, so the panel already has room when
        ' btnInstituteID_ButtonMouseClick makes the caption and combo visible.
        Me.pnlPrereq.Height = Me.picMediaControlsBG.Top + Me.picMediaControlsBG.Height + 2
        Me.pnlPrereqBG.Height = Me.pnlPrereq.Top + Me.pnlPrereq.Height + 2


        ' Placed 20 pixels below the prerequisites box, and stays disabled until
        ' IsPrerequisitesReady succeeds in IDs_DONE or at the end of the institute step.
        With Me.pnlTestBG
            .Parent = Me.picActBG
            .Location = New Point(0, Me.pnlPrereqBG.Top + Me.pnlPrereqBG.Height + 20)
            .Size = New Size(.Parent.Width, 250)
            .BackColor = Me.picMediaControlsBG.BackColor
            .Enabled = False
        End With
        With Me.lblTestTitle
            .Parent = Me.pnlTestBG
            .Dock = DockStyle.Top
            .TextAlign = ContentAlignment.MiddleCenter
            .Font = New Font("Microsoft Sans Serif", 8.0!, FontStyle.Bold)
        End With

        With Me.pnlTest
            .Parent = Me.pnlTestBG
            .Location = New Point(1, Me.lblPrereqTitle.Height + 1)
            .Width = .Parent.Width - 2
            .BackColor = Session.View.picSesBG.BackColor
        End With

        With Me.lblRetell
            .Parent = Me.pnlTest
            .Location = New Point(21, 5)
            .TextAlign = ContentAlignment.BottomLeft
            .Width = .Parent.Width - .Left
        End With

        ' The three part buttons form a chain. Retelling starts enabled, and completing each part
        ' in ChangeTestState enables the next one.
        With Me.btnRetell
            .Parent = Me.pnlTest
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.StatePress
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 79
            .ButtonIconLocation = New Point(btnStudID.ButtonIconLocation.X, 2)
            .Location = New Point(Me.lblRetell.Left, Me.lblRetell.Top + Me.lblRetell.Height + 3)
        End With


        With Me.lblImpromptu
            .Parent = Me.pnlTest
            .Location = New Point(Me.btnRetell.Left, Me.btnRetell.Top + Me.btnRetell.Height + 10)
            .TextAlign = ContentAlignment.BottomLeft
            .Width = .Parent.Width - .Left
        End With

        With Me.btnImpromptu
            .Parent = Me.pnlTest
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.StatePress
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 79
            .ButtonIconLocation = New Point(btnStudID.ButtonIconLocation.X, 2)
            .Location = New Point(Me.lblImpromptu.Left, Me.lblImpromptu.Top + Me.lblImpromptu.Height + 3)
            .Enabled = False
        End With

        With Me.lblDialog
            .Parent = Me.pnlTest
            .Location = New Point(Me.btnImpromptu.Left, Me.btnImpromptu.Top + Me.btnImpromptu.Height + 10)
            .TextAlign = ContentAlignment.BottomLeft
            .Width = .Parent.Width - .Left
        End With

        With Me.btnDialog
            .Parent = Me.pnlTest
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.StatePress
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 79
            .ButtonIconLocation = New Point(btnStudID.ButtonIconLocation.X, 2)
            .Location = New Point(Me.lblDialog.Left, Me.lblDialog.Top + Me.lblDialog.Height + 3)
            .Enabled = False
        End With
        Me.pnlTest.Height = Me.btnDialog.Top + Me.btnDialog.Height + 20
        Me.pnlTestBG.Height = Me.pnlTest.Top + Me.pnlTest.Height + 2
        'END_SCREENINIT

        oMySession = Session

        ' Applies test state 0 to set up the student ID button for the current connection.
        ' CultureChanged then fills every text, including the ID placeholder that later ID checks
        ' compare against.
        ChangeTestState(0)
        CultureChanged()

        btnStudID.Focus()
    End Sub

    ''' <summary>
    ''' This class's cleanup in Dispose(True) runs first: it removes pair sessions, resets IDs,
    ''' tells students the test is over and disposes controls. The base class disposal follows.
    ''' </summary>
    Public Overrides Sub Dispose()
        Dispose(True)
        MyBase.Dispose()
        GC.SuppressFinalize(Me)
    End Sub

    Private Overloads Sub Dispose(ByVal disposing As Boolean)

        ' Teardown undoes the test setup in order. Students leave pair sessions, every accepted
        ' student's TestID is emptied, the activity property is removed from the session, and all
        ' students receive Completed so anyone still inside a part stops.
        If disposing Then

            'Remove sessions from all student in group session
            RemoveAllSTMGroups()
            'reset student confirm IDs
            UpdateStudentTestIDs("")

            'Remove STM properties from session
            oMySession.RemoveSTMProperty("Activities/TEM", False)

            'change student state if the test has been ongoing
            SendStateChangeInfoToUsers( _
                        GUICommon.TEMActivity.TestState.Completed)



            ' The test info is cleared both from the session, where completed parts stored it, and
            ' from this instance.
            oMySession.TEMInfo = Nothing
            m_TEMInfo = Nothing
            Call Me.btnStudID.Dispose()
            Call Me.btnInstituteID.Dispose()
            Call Me.btnRetell.Dispose()
            Call Me.btnImpromptu.Dispose()
            Call Me.btnDialog.Dispose()
            ' The base class's start and end buttons are disposed here as well.
            Call Me.btnEndActivity.Dispose()
            Call Me.btnStartActivity.Dispose()
            Me.lblPrereqTitle.Dispose()
            Me.lblTestTitle.Dispose()
            Me.lblIdentification.Dispose()
            Me.lblRetell.Dispose()
            Me.lblImpromptu.Dispose()
            Me.lblDialog.Dispose()
            Me.pnlTest.Dispose()
            Me.pnlPrereq.Dispose()
            Me.pnlPrereqBG.Dispose()
            Me.pnlTestBG.Dispose()
            Me.DuplicateStudIDCollection.Clear()

            ' The view exists only if the institute step or a part was opened at least once.
            If Not Me.fTEMView Is Nothing Then
                Me.fTEMView.Dispose()
                Me.fTEMView = Nothing
            End If

        End If
    End Sub
#End Region

    ''' <summary>
    ''' Reloads every visible text and the ID placeholder from LOCAL for the current culture, and
    ''' also resets m_TEMInfo.TestName.
    ''' </summary>
    Friend Overrides Sub CultureChanged()
        MyBase.CultureChanged()

        'BEGIN_SCREENTEXT

        m_sEnteringText = LOCAL.Text("ACT_AP_WAITINGID", _
                    "Waiting for ID...")
        ' The test name goes into m_TEMInfo rather than a control. btnInstituteID_ButtonMouseClick
        ' sets it again just before opening the view.
        m_TEMInfo.TestName = LOCAL.Text("TEM4_TITLE", _
                    "TEM4 Oral test")
        lblPrereqTitle.Text = LOCAL.Text("TEM_PREREQ", _
                    "Prerequisites")
        lblIdentification.Text = LOCAL.Text("TEM_IDENTIFICATION", _
                    "Identifications")
        btnStudID.ButtonText = LOCAL.Text("TEM_BTN_STUDID", _
                    "Students")
        btnStudID.ButtonToolTip = LOCAL.Text("TEM_TTIP_STUDID", _
                    "Sends ID requests to students and waits until all students has entered required info")
        btnInstituteID.ButtonText = LOCAL.Text("TEM_BTN_INSTITUTE", _
                    "Institute")
        btnInstituteID.ButtonToolTip = LOCAL.Text("TEM_TTIP_INSTITUTE", _
                    "Opens view for Tutor to enter institute related information")

        lblTestTitle.Text = LOCAL.Text("TEM_EXECUTETEST", _
                    "Executing the test")

        lblRetell.Text = LOCAL.Text("TEM_RETELL", _
                    "Retelling")
        ' All three part buttons use the same TEM_BTN_START text key.
        btnRetell.ButtonText = LOCAL.Text("TEM_BTN_START", "Start")
        btnRetell.ButtonToolTip = LOCAL.Text("TEM_TTIP_RETELL", _
                    "Opens view for Tutor to execute the retelling part of the test")

        lblImpromptu.Text = LOCAL.Text("TEM_IMPROMPTU", _
                    "Impromptu speech")
        btnImpromptu.ButtonText = LOCAL.Text("TEM_BTN_START", _
                    "Start")
        btnImpromptu.ButtonToolTip = LOCAL.Text("TEM_TTIP_IMPROMPTU", _
                    "Opens view for Tutor to execute the impromptu speech part of the test")

        lblDialog.Text = LOCAL.Text("TEM_DIALOG", _
                    "Dialogue")
        btnDialog.ButtonText = LOCAL.Text("TEM_BTN_START", _
                    "Start")
        btnDialog.ButtonToolTip = LOCAL.Text("TEM_TTIP_DIALOG", _
                    "Opens view for Tutor to execute the dialogue part of the test")
        'END_SCREENTEXT
    End Sub

#Region " Private Methods "
    ''' <summary>
    ''' Returns True when no accepted student holds a real ID, meaning every TestID is empty or
    ''' equals the placeholder; with no accepted users it also returns True. The click handler uses
    ''' it to send a fresh request to everyone without asking.
    ''' </summary>
    Private Function IsIDsCleared() As Boolean
        Dim htUsers As New SortedList(Of String, clsUser)

        htUsers = oMySession.Controller.GetAcceptedUsers

        For Each oUser As clsUser In htUsers.Values
            If oUser.TestID.Length > 0 AndAlso Not oUser.TestID.Equals(m_sEnteringText) Then
                Return False
            End If
        Next oUser
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when there is at least one accepted student, every TestID is exactly 14
    ''' characters, none equals the placeholder, and no two are equal. As a side effect it refreshes
    ''' DuplicateStudIDCollection, which stays empty when the loop stops early on a short or pending
    ''' ID.
    ''' </summary>
    Private Function IsIDsReady() As Boolean
        Dim htUsers As New SortedList(Of String, clsUser)

        htUsers = oMySession.Controller.GetAcceptedUsers

        If htUsers.Count = 0 Then Return False

        Dim htIDTemp As New SortedList(Of String, clsUser)
        Dim htDuplicateIDs As New SortedList(Of String, clsUser)
        ' Clearing first makes the duplicate collection reflect only this call's findings.
        Me.DuplicateStudIDCollection.Clear()

        For Each oUser As clsUser In htUsers.Values
            ' 14 matches the DigitCount sent to students with the ID request in
            ' SendStateChangeInfoToStudent.
            If oUser.TestID.Length = 14 Then

                If oUser.TestID.Equals(m_sEnteringText) Then
                    Return False
                ElseIf htIDTemp.ContainsKey(oUser.TestID) Then
                    'add to duplicate Ids tableand to duplicate users
                    If Not htDuplicateIDs.ContainsKey(oUser.TestID) Then
                        ' Only the first repeat of an ID is recorded;
                        ' UpdateDuplicateStudentsCollection then finds every holder. Example with
                        ' 14-character IDs X, X and Y: htIDTemp ends as {X, Y} and htDuplicateIDs
                        ' as {X}, both X holders go into DuplicateStudIDCollection, and the result
                        ' is False.
                        htDuplicateIDs.Add(oUser.TestID, oUser)
                    End If
                Else
                    htIDTemp.Add(oUser.TestID, oUser)
                End If

            Else
                Return False
            End If

        Next oUser

        If htDuplicateIDs.Count.Equals(0) Then
            Return True
        Else
            'update duplicate users collection
            UpdateDuplicateStudentsCollection(htDuplicateIDs)

            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks the institute flag first, so IsIDsReady and its duplicate refresh run only once the
    ''' institute step has succeeded.
    ''' </summary>
    Private Function IsPrerequisitesReady() As Boolean
        If Not m_bInstituteInfoOK Then Return False

        Return IsIDsReady()
    End Function

    ''' <summary>
    ''' Warns the tutor and returns True when the accepted student count is odd. Example: 5 students
    ''' give 2.5, floor 2, remainder 0.5 &gt; 0, so True. 4 students give 2.0 with remainder 0, so
    ''' False, and 0 students also give False.
    ''' </summary>
    Private Function IsOddParticipants() As Boolean
        Dim htUsers As New SortedList(Of String, clsUser)

        htUsers = oMySession.Controller.GetAcceptedUsers

        Dim dUserCount As Decimal = htUsers.Count / 2
        Dim dFraction As Decimal = Math.Floor(dUserCount)
        Dim dArithmetical As Double = Convert.ToDouble(Decimal.Subtract(dUserCount, dFraction))

        If dArithmetical > 0 Then
            MessageBox.Show( _
                LOCAL.Text("TEM_DLG_ODDSTUDS", _
                    "There is not pair for every participant. Dialogue phase of the test requires a pair for every participant."), _
                BRAND.THISAPPLICATION_NAME, _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation, _
                MessageBoxDefaultButton.Button1, _
                LOCAL.MessageBoxOption)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns False only when the audio source is the none type and the tutor cancels the warning.
    ''' Any other source passes without a prompt.
    ''' </summary>
    Private Function IsMediasourceOK() As Boolean
        If (Session.AudioSource.ID.Equals(AUDIOSOURCES.AUDIOSOURCETYPE_NONE)) Then
            If MessageBox.Show( _
                LOCAL.Text("TEM_DLG_NOSOURCE", _
                    "Selected mediasource is currently none. Are you sure you want to execute the test without a mediasource?"), _
                    BRAND.THISAPPLICATION_NAME, _
                    MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Question, _
                    MessageBoxDefaultButton.Button1, _
                    LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.Cancel Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Adds every accepted user whose TestID equals one of the given duplicate IDs. Keying by user
    ''' ID string keeps each user in the collection once.
    ''' </summary>
    Private Sub UpdateDuplicateStudentsCollection(ByVal DuplicateIDCollection As SortedList(Of String, clsUser))
        Dim htUsers As New SortedList(Of String, clsUser)
        htUsers = oMySession.Controller.GetAcceptedUsers

        For Each oUser As clsUser In htUsers.Values
            For i As Integer = 0 To DuplicateIDCollection.Count - 1
                If oUser.TestID.Equals(DuplicateIDCollection.Keys(i)) Then
                    If Not DuplicateStudIDCollection.ContainsKey(oUser.ID.ToString) Then
                        Me.DuplicateStudIDCollection.Add(oUser.ID.ToString, oUser)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Shown when every ID is already valid. OK forces the next request to go to all students and
    ''' returns True; Cancel returns False and leaves m_bAskFromAll unchanged.
    ''' </summary>
    Private Function ReRequestIDMessage() As Boolean
        If MessageBox.Show( _
                    LOCAL.Text("ACT_AP_DLG_ALL_READY", _
                    "All students have already entered their ID's. Would you like to clear existing ID's and make a new query?"), _
                    BRAND.THISAPPLICATION_NAME, _
                    MessageBoxButtons.OKCancel, _
                    MessageBoxIcon.Question, _
                    MessageBoxDefaultButton.Button1, _
                    LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.Cancel Then
            Return False
        Else
            m_bAskFromAll = True
            Return True
        End If
    End Function

    ''' <summary>
    ''' On any connection change, connected or not, every ID is emptied and the test returns to
    ''' Initializing. There the student ID button is enabled only when APPMODEL.Connected is True.
    ''' </summary>
    Friend Overrides Sub ConnectionChanged(ByVal bConnected As Boolean)
        UpdateStudentTestIDs("")

        ChangeTestState(GUICommon.TEMActivity.TestState.Initializing)

    End Sub

    ''' <summary>
    ''' Writes the same TestID to every accepted student. Nothing is turned into an empty string so
    ''' TestID receives text, and nothing happens before a session has been stored.
    ''' </summary>
    Private Sub UpdateStudentTestIDs(ByVal sText As String)
        Dim colUsers As New SortedList(Of String, clsUser)
        If sText Is Nothing Then
            sText = ""
        End If
        If Not oMySession Is Nothing Then
            colUsers = oMySession.Controller.GetAcceptedUsers
            For Each oUser As clsUser In colUsers.Values
                oUser.TestID = sText
            Next
        End If

    End Sub

    ''' <summary>
    ''' Central state switch. Each case sets the buttons and panels for its state. The part states
    ''' also open fTEMView modally; when the tutor confirms with OK they store m_TEMInfo in the
    ''' session, stop the session and unlock the next part. States without a case only update
    ''' m_CurrentState.
    ''' </summary>
    Private Sub ChangeTestState(ByVal iState As GUICommon.TEMActivity.TestState)
        Dim bLanConnected As Boolean = APPMODEL.Connected
        'update current state variable
        m_CurrentState = iState

        ' m_CurrentState is already set at this point because fTEMView_DocumentStateChanged,
        ' raised while a modal view below is open, reads it to notify students.
        Select Case iState
            Case GUICommon.TEMActivity.TestState.Initializing
                With btnStudID
                    ' Without a LAN connection the button is disabled and given icon 79 instead of
                    ' 78.
                    .Enabled = bLanConnected
                    If .Enabled Then
                        .ButtonIconIndex = 78
                    Else
                        .ButtonIconIndex = 79
                    End If
                    .ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
                End With
                Me.pnlPrereqBG.Enabled = True
                Me.pnlTestBG.Enabled = False

            Case GUICommon.TEMActivity.TestState.RequestIDs

                ' A full request first overwrites every TestID with the placeholder, so IsIDsReady
                ' stays False until each student replies. A partial request leaves valid IDs as
                ' they are.
                If m_bAskFromAll Then
                    'reset student confirm IDs
                    UpdateStudentTestIDs(m_sEnteringText)

                    'send ID request to all
                    SendIDRequestToUsers(True)
                Else
                    'send ID request to duplicate
                    SendIDRequestToUsers(False)
                End If

                ' Keeps the toggle pressed while replies are awaited. StudentIDChanged releases it
                ' when the full set is ready.
                btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOn

            Case GUICommon.TEMActivity.TestState.IDs_DONE
                If btnStudID.Enabled Then
                    btnStudID.ButtonIconIndex = 37
                Else
                    btnStudID.ButtonIconIndex = 77
                End If


                'student IDs collect complete. 
                ' Check the institute settings
                If IsPrerequisitesReady() Then
                    ' The retelling part unlocks only if the institute step is also done;
                    ' otherwise btnInstituteID_ButtonMouseClick performs the same check when it
                    ' finishes.
                    btnRetell.ButtonIconIndex = 78
                    Me.pnlTestBG.Enabled = True
                End If
                
            Case GUICommon.TEMActivity.TestState.Retell_Ready
                ' Prerequisites are locked during retelling so IDs and institute data cannot
                ' change while the part runs.
                pnlPrereqBG.Enabled = False

                ' Unlike the later parts, retelling notifies students before its view opens.
                SendStateChangeInfoToUsers(m_CurrentState)

                m_TEMInfo.TestState = GUICommon.TEMActivity.TestState.Retell_Ready
                ' ShowDialog blocks here until the tutor closes the view. Player commands and
                ' document events meanwhile arrive through the fTEMView handlers.
                If fTEMView Is Nothing Then fTEMView = New frmTEMView
                fTEMView.TEMInfo = m_TEMInfo

                If fTEMView.ShowDialog = Windows.Forms.DialogResult.OK Then
                    m_TEMInfo.TestState = GUICommon.TEMActivity.TestState.Retell_Completed
                    Session.TEMInfo = m_TEMInfo

                    'back to initial
                    oMySession.State = GUICommon.Enums.SessionStates.Stopped

                    btnRetell.ButtonIconIndex = 37
                    btnRetell.Enabled = False
                    Me.btnImpromptu.Enabled = True
                    btnImpromptu.ButtonIconIndex = 78
                Else
                    'cancel. Disable continueing testing if ongoing
                    SendStateChangeInfoToUsers(GUICommon.TEMActivity.TestState.Completed)

                    'activate prereq part (ids)
                    pnlPrereqBG.Enabled = True

                End If
                ' The part button is released whether the part was completed or cancelled. On
                ' Cancel the ID and institute panel is enabled again, so prerequisites can be
                ' redone.
                btnRetell.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff

            Case GUICommon.TEMActivity.TestState.Impromptu_Ready

                ' Students are not notified here; fTEMView_DocumentStateChanged sends this state
                ' once the view reports its document opened.
                m_TEMInfo.TestState = GUICommon.TEMActivity.TestState.Impromptu_Ready
                If fTEMView Is Nothing Then fTEMView = New frmTEMView
                fTEMView.TEMInfo = m_TEMInfo

                If fTEMView.ShowDialog = Windows.Forms.DialogResult.OK Then
                    m_TEMInfo.TestState = GUICommon.TEMActivity.TestState.Impromptu_Completed
                    Session.TEMInfo = m_TEMInfo

                    'back to initial
                    oMySession.State = GUICommon.Enums.SessionStates.Stopped

                    btnImpromptu.ButtonIconIndex = 37
                    ' On Cancel the impromptu button stays enabled so the part can be run again;
                    ' only the students are stopped.
                    btnImpromptu.Enabled = False
                    btnDialog.Enabled = True
                Else
                    'disable continueing testing if ongoing
                    SendStateChangeInfoToUsers(GUICommon.TEMActivity.TestState.Completed)
                End If
                btnImpromptu.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff

            Case GUICommon.TEMActivity.TestState.Dialog_PairsMade

                'remove STM groups created previous use
                RemoveAllSTMGroups()

                ' Old pairs are removed first, so labels restart at Pair 1 and no student stays in
                ' an earlier pair session.
                MakeGroups()

                'start playing
                m_TEMInfo.TestState = GUICommon.TEMActivity.TestState.Dialog_PairsMade
                If fTEMView Is Nothing Then fTEMView = New frmTEMView
                fTEMView.TEMInfo = m_TEMInfo

                Dim fresult As Windows.Forms.DialogResult = fTEMView.ShowDialog
                ' Group audio is closed whatever the result, because fTEMView_PlayerCommandChanged
                ' opens it on StartRecord during Dialog_Play.
                OpenGroupAudios(False)
                If fresult = Windows.Forms.DialogResult.OK Then
                    m_TEMInfo.TestState = GUICommon.TEMActivity.TestState.Dialog_Completed
                    Session.TEMInfo = m_TEMInfo

                    'back to initial
                    oMySession.State = GUICommon.Enums.SessionStates.Stopped

                    btnDialog.ButtonIconIndex = 37
                    btnDialog.Enabled = False
                End If
                'stop activity
                SendStateChangeInfoToUsers(GUICommon.TEMActivity.TestState.Completed)
                ' Students receive Completed after the dialogue whether it was confirmed or
                ' cancelled.
                btnDialog.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff

                ' AndAlso skips UpdateDatabase when the dialogue was cancelled. The folder prompt
                ' appears only when every record was added.
                If fresult = Windows.Forms.DialogResult.OK AndAlso UpdateDatabase() Then
                    If MessageBox.Show( _
                        LOCAL.Text("TEM_DLG_DONE", _
                            "TEM4 Oral test has been completed successfully. Would you like to open the collection folder now?"), _
                            BRAND.THISAPPLICATION_NAME, _
                            MessageBoxButtons.YesNo, _
                            MessageBoxIcon.Information, _
                            MessageBoxDefaultButton.Button1, _
                            LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.Yes Then
                        ' The instance is constructed with the collection folder and not kept.
                        Dim oStarter As New clsProcessStarter(m_TEMInfo.CollectionFolder)
                    End If
                End If

                ' Pairs are removed after every dialogue run, confirmed or not.
                RemoveAllSTMGroups()

        End Select

        'update current state variable 
        m_CurrentState = iState
    End Sub

    ''' <summary>
    ''' Writes one student record per accepted user in ID sort order, then the institute record. A
    ''' failed write shows a message naming the student or institute but does not stop the loop. The
    ''' result is False if any write failed.
    ''' </summary>
    Private Function UpdateDatabase() As Boolean
        Dim colUsers As New SortedList(Of String, clsUser)
        Dim oUser As clsUser
        Dim bStatus As Boolean = True

        colUsers = Sort_UsersList(oMySession.Controller.GetAcceptedUsers, _
                            BrandPridelio.TutorCommon.UserSortMode.ID)

        For Each oUser In colUsers.Values
            If Not m_DB.AddStudentRecord(oUser) Then
                MessageBox.Show( _
                    LOCAL.Text("TEM_DLG_STUDREC_ERR", _
                        "Adding partcipant record to database failed.") & _
                        Chr(13) + Chr(10) & _
                        LOCAL.Text("TEM_DLG_STUDNAME", _
                        "Participant's name:") & " " & oUser.Name, _
                    BRAND.THISAPPLICATION_NAME, _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation, _
                    MessageBoxDefaultButton.Button1, _
                    LOCAL.MessageBoxOption)
                bStatus = False
            End If
        Next

        If Not m_DB.AddUniversityRecord(m_TEMInfo.InstituteName) Then
            MessageBox.Show( _
                LOCAL.Text("TEM_DLG_INSTITUTEREC_ERR", _
                    "Adding institute record to database failed.") & _
                    Chr(13) + Chr(10) & _
                    LOCAL.Text("TEM_DLG_INSTNAME", _
                    "Institute name:") & " " & m_TEMInfo.InstituteName, _
                BRAND.THISAPPLICATION_NAME, _
                MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation, _
                MessageBoxDefaultButton.Button1, _
                LOCAL.MessageBoxOption)
            bStatus = False
        End If

        Return bStatus

    End Function


    ''' <summary>
    ''' Shows the not-ready dialog and returns False on Cancel. IsIDsReady runs first so
    ''' DuplicateStudIDCollection is current before DuplicateIDsFound is read. The dialog's
    ''' AskFromAll choice is copied into m_bAskFromAll whichever button closed it.
    ''' </summary>
    Private Function ShowIDsNotReadyMessage() As Boolean
        Dim bStatus As Boolean = True
        Dim dlgDialog As New frmStudIDCloseDialog

        dlgDialog.AskFromAll = IsIDsReady()
        dlgDialog.DuplicateIDsFound = Not Me.DuplicateStudIDCollection.Count.Equals(0)

        dlgDialog.ShowDialog()

        If dlgDialog.DialogResult = Windows.Forms.DialogResult.Cancel Then bStatus = False

        m_bAskFromAll = dlgDialog.AskFromAll

        dlgDialog.Dispose()
        dlgDialog = Nothing

        Return bStatus
    End Function

    ''' <summary>
    ''' With bSendToAll, every accepted student gets the ID request. Otherwise only students whose
    ''' TestID is the placeholder, empty, or shared with another student get it. Each chosen student
    ''' gets player_locked set to 0, loses the TEM activity property and has its TestID reset before
    ''' the message is sent.
    ''' </summary>
    Private Sub SendIDRequestToUsers( _
                ByVal bSendToAll As Boolean)

        Dim colUsers As New SortedList(Of String, clsUser)
        Dim bSendToDuplicate As Boolean = bSendToAll
        Dim oUser As clsUser


        colUsers = oMySession.Controller.GetAcceptedUsers
        For Each oUser In colUsers.Values
            If Not bSendToDuplicate Then
                ' The flag is recomputed for each user. It can only turn True here when a partial
                ' request was asked for.
                bSendToDuplicate = (oUser.TestID.Equals(m_sEnteringText) Or _
                              oUser.TestID.Length = 0 Or _
                 Me.DuplicateStudIDCollection.ContainsKey(oUser.ID.ToString))
            End If

            If bSendToDuplicate Then

                'set STM-properties to user
                With oUser
                    .SetSTMProperty("player_locked", _
                                0, _
                                True, _
                                False)

                    .RemoveSTMProperty("Activities/TEM", True)

                    'reset ID of current student
                    .TestID = m_sEnteringText
                End With
                SendStateChangeInfoToStudent(oUser, _
                            GUICommon.TEMActivity.TestState.RequestIDs)
            End If

            ' Restores the flag so one selected student does not carry the selection over to the
            ' next user.
            bSendToDuplicate = bSendToAll

        Next oUser

    End Sub

    ''' <summary>
    ''' Sends the same state to every accepted student, one message each.
    ''' </summary>
    Private Sub SendStateChangeInfoToUsers( _
                ByVal state As GUICommon.TEMActivity.TestState)
        Dim colUsers As New SortedList(Of String, clsUser)
        Dim oUser As clsUser

        colUsers = oMySession.Controller.GetAcceptedUsers
        For Each oUser In colUsers.Values
            SendStateChangeInfoToStudent(oUser, _
                        state)
        Next oUser

    End Sub


    ''' <summary>
    ''' Builds a hashtable for one student: TestState and the timings of the current part, then
    ''' ActivityType 0. It logs the state and sends the table as a DATA_OBJECT to the student's STM
    ''' user. Example: Impromptu_Play sends TestState, ImpromptuReadTime, ImpromptuRecordTime and
    ''' ActivityType.
    ''' </summary>
    Private Sub SendStateChangeInfoToStudent( _
                ByVal oStud As clsUser, _
                ByVal state As GUICommon.TEMActivity.TestState)

        Dim objTemp As New GUICustomMessage.Message
        Dim htTemp As New Hashtable
        Select Case state
            Case GUICommon.TEMActivity.TestState.RequestIDs, _
                        GUICommon.TEMActivity.TestState.IDs_DONE

                ' IDs_DONE is sent as RequestIDs, so students see the same ID request state in
                ' both cases, with DigitCount 14 matching the length IsIDsReady accepts.
                htTemp.Add("TestState", _
                            CInt(GUICommon.TEMActivity.TestState.RequestIDs))
                htTemp.Add("DigitCount", _
                            14)

            Case GUICommon.TEMActivity.TestState.Completed

                htTemp.Add("TestState", _
                            CInt(state))
            Case GUICommon.TEMActivity.TestState.Retell_Ready, _
                        GUICommon.TEMActivity.TestState.Retell_Play

                htTemp.Add("TestState", _
                            CInt(state))

                htTemp.Add("RetellRecordTime", _
                                m_TEMInfo.RetellRecordTime)

            Case GUICommon.TEMActivity.TestState.Impromptu_Ready, _
                        GUICommon.TEMActivity.TestState.Impromptu_Play

                htTemp.Add("TestState", _
                            CInt(state))

                htTemp.Add("ImpromptuReadTime", _
                            m_TEMInfo.ImpromptuReadTime)

                htTemp.Add("ImpromptuRecordTime", _
                            m_TEMInfo.ImpromptuRecordTime)

            Case GUICommon.TEMActivity.TestState.Dialog_PairsMade, _
                            GUICommon.TEMActivity.TestState.Dialog_Play

                htTemp.Add("TestState", _
                            CInt(state))

                htTemp.Add("DialogReadTime", _
                            m_TEMInfo.DialogReadTime)

                htTemp.Add("DialogRecordTime", _
                            m_TEMInfo.DialogRecordTime)

                ' Each student learns its role, A or B, as set by MakeGroups; this case therefore
                ' relies on MakeGroups having run first.
                htTemp.Add("UserRole", _
                            oStud.ClassroomPos)

            ' Any other state sends only ActivityType, with no TestState key.
            Case Else

        End Select

        htTemp.Add("ActivityType", 0)

        objTemp.Type = STMConstants.stcPayLoadType.DATA_OBJECT
        objTemp.Data = htTemp

        APPLOG.WriteLine( _
                "<- TEM4 info to stud         ID: " & oStud.ID.ToString _
                & "  Info: " & state.ToString)

        MySTM.Statemanager.CommonOperations.SendObject(MySTM.Classroom, _
                    oStud.STMUser, _
                    objTemp)
    End Sub

    ''' <summary>
    ''' Runs when a student's ID changes. Once the whole set is ready, the ID toggle is released and
    ''' IDs_DONE may unlock the test parts; while any ID is missing, pending or duplicated, nothing
    ''' changes.
    ''' </summary>
    Friend Overrides Sub StudentIDChanged()
        If IsIDsReady() Then
            btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
            ChangeTestState(GUICommon.TEMActivity.TestState.IDs_DONE)
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Label numbers count from 1 after each RemoveAllSTMGroups reset and are formatted with the
    ''' invariant culture.
    ''' </summary>
    Private Function GetNextGroupLabel() As String
        m_iGroupLabelCounter += 1
        Return m_iGroupLabelCounter.ToString(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Pairs accepted students in the order Sort_UsersList returns for ID mode. Each pass takes the
    ''' first remaining user as A and the next as B, sets each one's PairTestID to the other's
    ''' TestID, and wraps them in a new group with a fresh ID and label. Example: order 3, 7, 9, 12
    ''' gives Pair 1 = 3 (A), 7 (B) and Pair 2 = 9 (A), 12 (B). Count \ 2 leaves an odd last user
    ''' unpaired, which btnDialog_Click checks against beforehand.
    ''' </summary>
    Private Sub MakeGroups()
        Dim iPairSize As Integer = 2
        Dim colUsers As New SortedList(Of String, clsUser)
        Dim oUser1, oUser2, oUser As clsUser
        Dim i, j As Integer
        Dim oGroup As clsGroup

        colUsers = Sort_UsersList(oMySession.Controller.GetAcceptedUsers, _
                    BrandPridelio.TutorCommon.UserSortMode.ID)

        For i = 1 To (colUsers.Count \ iPairSize)
            oGroup = New clsGroup
            oGroup.ID = APPMODEL.Controller.GetNextGroupID.ToString
            'make pairs
            oUser1 = New clsUser
            oUser2 = New clsUser

            For j = 1 To iPairSize
                If j = 1 Then
                    ' Values(0) is always the next unpaired user, because each taken user is
                    ' removed from the list at the end of the inner loop.
                    oUser1 = colUsers.Values(0)
                    oUser1.ClassroomPos = "A"
                    oUser = oUser1
                Else
                    oUser2 = colUsers.Values(0)
                    oUser2.ClassroomPos = "B"
                    ' Both PairTestIDs are set when B is taken, since only then are both users
                    ' known.
                    oUser2.PairTestID = oUser1.TestID
                    oUser1.PairTestID = oUser2.TestID
                    oUser = oUser2
                End If

                oGroup.Users.Add(oUser.ID.ToString(CultureInfo.InvariantCulture), oUser)
                colUsers.Remove(colUsers.Keys(0))
            Next j

            oGroup.Label = LOCAL.Text("TEM_PAIR", _
                        "Pair") & " " & GetNextGroupLabel()

            'create STM session 
            CreateGroup(oGroup)
            'highlight group
            HilightGroup(oGroup, False)

        Next i

    End Sub
#Region " STM-group related "
    ''' <summary>
    ''' Registers the group in the application-wide APPMODEL.Groups and in myGroups, skipping keys
    ''' already present, then asks STM to create a closed session named by the group ID. STMSession
    ''' is not assigned here, which is why RemoveAllSTMGroups may find groups without one.
    ''' </summary>
    Private Sub CreateGroup(ByVal oGroup As clsGroup)

        APPLOG.WriteLine("<- CreateGroup               ID: " & oGroup.ID.ToString(CultureInfo.InvariantCulture))

        If Not APPMODEL.Groups.ContainsKey(oGroup.ID.ToString(CultureInfo.InvariantCulture)) Then
            APPMODEL.Groups.Add(oGroup.ID.ToString(CultureInfo.InvariantCulture), oGroup)
        End If

        If Not myGroups.ContainsKey(oGroup.ID.ToString(CultureInfo.InvariantCulture)) Then
            myGroups.Add(oGroup.ID.ToString(CultureInfo.InvariantCulture), oGroup)
        End If

        MySTM.Statemanager.CommonOperations.CreateSession(MySTM.Classroom, _
                                   oGroup.ID.ToString(CultureInfo.InvariantCulture), _
                                   STM.Enums.SessionType.stcClosedSession)

    End Sub

    ''' <summary>
    ''' Colours the pair position and name labels in each member's view red when highlighted and
    ''' black otherwise. A Nothing group is ignored.
    ''' </summary>
    Shared Sub HilightGroup(ByVal oGroup As clsGroup, _
                ByVal bHilight As Boolean)
        Dim oUser As clsUser

        If Not oGroup Is Nothing Then
            For Each oUser In oGroup.Users.Values
                If bHilight Then
                    oUser.View.lblPairPos.ForeColor = Color.Red
                    oUser.View.lblPairName.ForeColor = Color.Red
                Else
                    oUser.View.lblPairPos.ForeColor = Color.Black
                    oUser.View.lblPairName.ForeColor = Color.Black
                End If
            Next oUser
        End If
    End Sub

    ''' <summary>
    ''' First removes all students from every pair session, then deletes the sessions. A group whose
    ''' STM session does not exist yet is flagged DeleteWhenCreated instead. Finally forgets all
    ''' groups and resets the label counter; with no groups, only the counter changes.
    ''' </summary>
    Private Sub RemoveAllSTMGroups()
        Dim oGroup As clsGroup

        For Each oGroup In myGroups.Values
            RemoveAllStudentsFromSTMGroup(oGroup)
        Next

        For Each oGroup In myGroups.Values
            If Not oGroup.STMSession Is Nothing Then
                If Not MySTM.Statemanager Is Nothing Then
                    APPLOG.WriteLine("<- Remove group              ID: " & oGroup.ID.ToString(CultureInfo.InvariantCulture))
                    MySTM.Statemanager.CommonOperations.DeleteSession(MySTM.Classroom, _
                                oGroup.STMSession)
                End If
            Else
                APPLOG.WriteLine("Remove group failed              ID: " & oGroup.ID.ToString(CultureInfo.InvariantCulture) & "  Group is not created yet -> Remove when created")
                oGroup.DeleteWhenCreated = True
            End If
        Next oGroup


        myGroups.Clear()
        m_iGroupLabelCounter = 0
    End Sub

    ''' <summary>
    ''' Clears APPMODEL.MonitoredStudent when it is a member, then removes each member from the pair
    ''' session. Each member's Group is unlinked even when the STM removal did not happen.
    ''' </summary>
    Private Shared Sub RemoveAllStudentsFromSTMGroup(ByVal oGroup As clsGroup)
        Dim oUser As clsUser

        For Each oUser In oGroup.Users.Values
            'set user to null
            If APPMODEL.MonitoredStudent Is oUser Then APPMODEL.MonitoredStudent = Nothing

            RemoveStudentFromSTMGroup(oUser, oGroup)
            oUser.Group = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Clears the user's ClassroomPos and returns STM's result for removing the user from the group
    ''' session. When the group session, the user's STM user or the Statemanager is Nothing, nothing
    ''' changes and the function returns False, the default Boolean.
    ''' </summary>
    Private Shared Function RemoveStudentFromSTMGroup( _
            ByVal oUser As clsUser, _
            ByVal oGroup As clsGroup) As Boolean

        If Not oGroup.STMSession Is Nothing Then
            If Not oUser.STMUser Is Nothing Then
                If Not MySTM.Statemanager Is Nothing Then
                    oUser.ClassroomPos = ""

                    APPLOG.WriteLine("<- RemoveStudentFromSTMGroup ID: " & _
                                oUser.ID.ToString(CultureInfo.InvariantCulture) & _
                                "  Group: " & _
                                oGroup.ID.ToString(CultureInfo.InvariantCulture))

                    Return MySTM.Statemanager.CommonOperations.RemoveUserFromSession(MySTM.Classroom, _
                                oGroup.STMSession, _
                                oUser.STMUser)
                End If
            End If
        End If

    End Function
#End Region

    ''' <summary>
    ''' Opens or closes group audio for every pair session: opened on StartRecord in Dialog_Play and
    ''' closed once the dialogue view returns.
    ''' </summary>
    Private Sub OpenGroupAudios(ByVal bOpen As Boolean)
        Dim oGroup As clsGroup

        For Each oGroup In myGroups.Values
            MySTM.GroupAudioActivate( _
                        oGroup.STMSession, _
                        bOpen, _
                        False, _
                        True, False, False)
        Next
    End Sub


#Region " Window event handlers "
    ''' <summary>
    ''' The toggle's current state picks the action. When pressed on, it first checks that students
    ''' are present and their count is even. It then asks everyone if no IDs exist, has the tutor
    ''' confirm a full re-request if all IDs are valid, and otherwise lets the not-ready dialog set
    ''' m_bAskFromAll. When released, incomplete IDs open the dialog; complete IDs move to IDs_DONE.
    ''' </summary>
    Private Sub btnStudID_ButtonMouseClick(ByVal sender As Object) Handles btnStudID.ButtonMouseClick
        If btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOn Then

            'request student IDs

            If Not IsStudentsInSession() Then
                btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
                Exit Sub
            End If

            If IsOddParticipants() Then
                btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
                Exit Sub
            End If


            If IsIDsCleared() Then
                'start ID request to all
                m_bAskFromAll = True
            Else
                If IsIDsReady() Then
                    If Not ReRequestIDMessage() Then
                        btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
                        Exit Sub
                    End If
                    ChangeTestState(GUICommon.TEMActivity.TestState.RequestIDs)
                    Exit Sub
                ElseIf Not ShowIDsNotReadyMessage() Then
                    btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
                    Exit Sub
                End If
            End If

            ' Complete IDs at this point either get a fresh request to everyone or are accepted as
            ' IDs_DONE, depending on m_bAskFromAll. Incomplete IDs always lead to RequestIDs, sent
            ' to everyone or only to missing and duplicate ones.
            If IsIDsReady() Then
                If m_bAskFromAll Then
                    ChangeTestState(GUICommon.TEMActivity.TestState.RequestIDs)
                Else
                    ChangeTestState(GUICommon.TEMActivity.TestState.IDs_DONE)
                    btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
                End If
            Else
                ChangeTestState(GUICommon.TEMActivity.TestState.RequestIDs)
            End If

        Else
            'Interrupt TEM-test
            ' 1) if not all have sent we should ask if it's OK to interrupt otherwise
            If Not IsIDsReady() Then
                ' Confirming re-sends the request to the group the dialog chose. Cancelling sets
                ' the toggle back on so collection continues.
                If ShowIDsNotReadyMessage() Then
                    ChangeTestState(GUICommon.TEMActivity.TestState.RequestIDs)
                Else
                    btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOn
                End If
            Else
                ChangeTestState(GUICommon.TEMActivity.TestState.IDs_DONE)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Institute step. It requires a student files collection path, offering the preferences view
    ''' when none is set, and a successful VerifyAndSetStreamMediaFilesSetting. It then shows the
    ''' media source choice and opens fTEMView in the Institute state. On OK it creates the
    ''' collection folder and initializes the database, and only then sets m_bInstituteInfoOK.
    ''' </summary>
    Private Sub btnInstituteID_ButtonMouseClick(ByVal sender As Object) Handles btnInstituteID.ButtonMouseClick
        If APPMODEL.StudentFilesCollectionPath.Length = 0 Then
            APPLOG.WriteLine("Collection path was NOT defined -> Info to user")

            If MessageBox.Show( _
                        LOCAL.Text("TEM_DLG_COLLDIR_ERR", _
                            "Collection path has to be defined before test can be done.") & _
                            Chr(13) + Chr(10) + Chr(13) + Chr(10) & _
                        LOCAL.Text("TEM_DLG_COLLDIR_SEL", _
                            "Would you like to select it now?"), _
                        BRAND.THISAPPLICATION_NAME, _
                        MessageBoxButtons.OKCancel, _
                        MessageBoxIcon.Exclamation, _
                        MessageBoxDefaultButton.Button1, _
                        LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.OK Then

                APPMODEL.Controller.OpenPreferencesView(frmPreferencies.TabID.Tutor)

            End If

            ' The button is released after the prompt either way, so the tutor clicks again once
            ' the path exists.
            btnInstituteID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
            Exit Sub
        End If

        ' if not enabled , enable. This way tutor can
        ' decide when to use media source
        If Not VerifyAndSetStreamMediaFilesSetting() Then
            btnInstituteID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
            Exit Sub
        End If

        Me.lblMediaSourceCaption.Visible = True
        Me.cboxMediaSources.Visible = True
        Me.picMediaControlsBG.Visible = False
        pnlPrereqBG.Refresh()


        If fTEMView Is Nothing Then fTEMView = New frmTEMView
        m_TEMInfo.TestName = LOCAL.Text("TEM4_TITLE", _
                    "TEM4 Oral test")
        m_TEMInfo.TestState = GUICommon.TEMActivity.TestState.Institute
        ' The application path is only a default; a folder already chosen in the view is kept on
        ' later runs.
        If m_TEMInfo.CollectionFolder.Length = 0 Then
            m_TEMInfo.CollectionFolder = APPMODEL.StudentFilesCollectionPath
        End If

        fTEMView.TEMInfo = m_TEMInfo
        If fTEMView.ShowDialog() = Windows.Forms.DialogResult.OK Then

            If Not CreateDirectory(m_TEMInfo.CollectionFolder, True) Then
                btnInstituteID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
                Exit Sub
            End If

            'Database initializ.
            If Not m_DB.Initialize(GUICommon.TEMActivity.ActivityType.TEM4, m_TEMInfo.CollectionFolder) Then
                MessageBox.Show( _
                    LOCAL.Text("TEM_DLG_DBERR", _
                    "Initializing the database failed."), _
                    BRAND.THISAPPLICATION_NAME, _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation, _
                    MessageBoxDefaultButton.Button1, _
                    LOCAL.MessageBoxOption)
                btnInstituteID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
                Exit Sub
            End If

            btnInstituteID.ButtonIconIndex = 37
            ' A cancelled view or a failed folder or database step exits or skips before this
            ' line, leaving m_bInstituteInfoOK as it was.
            m_bInstituteInfoOK = True
        End If
        btnInstituteID.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff

        'check if prereq. parts are ready
        If IsPrerequisitesReady() Then
            ' Same unlock as in IDs_DONE, for the case where the IDs were complete before the
            ' institute step finished.
            btnRetell.ButtonIconIndex = 78
            Me.pnlTestBG.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Retelling starts only if the tutor accepts a missing audio source and the student count is
    ''' even.
    ''' </summary>
    Private Sub btnRetell_ButtonMouseClick(ByVal sender As Object) Handles btnRetell.ButtonMouseClick
        If Not IsMediasourceOK() Or IsOddParticipants() Then
            btnRetell.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
            Exit Sub
        End If

        ChangeTestState(GUICommon.TEMActivity.TestState.Retell_Ready)
    End Sub

    ''' <summary>
    ''' Only for the impromptu and dialogue parts, whose ChangeTestState cases do not send their own
    ''' state, students are told the part state once the view reports its document opened.
    ''' </summary>
    Private Sub fTEMView_DocumentStateChanged(ByVal state As String) Handles fTEMView.DocumentStateChanged
        Select Case m_CurrentState
            Case GUICommon.TEMActivity.TestState.Impromptu_Ready, _
                        GUICommon.TEMActivity.TestState.Dialog_PairsMade

                ' inform participant(s) for view opened only after confirmed
                'and that was the first player command  if connected user 
                If state.Equals(CMCCommon.CMCCommonDefs.RROBJ_DOCSTATE_NAME_OPENED) Then
                    SendStateChangeInfoToUsers(m_CurrentState)

                End If

        End Select
    End Sub

    ''' <summary>
    ''' Maps view player commands to the session. StartPlay plays without recording or collecting
    ''' student tracks. StartRecord opens pair audio in Dialog_Play, sends the view's state to
    ''' students, and turns recording and collection on. StopPlay stops the session and switches to
    ''' the none audio source. PausePlay changes nothing.
    ''' </summary>
    Private Sub fTEMView_PlayerCommandChanged(ByVal cmd As frmTEMView.PlayerCommand) Handles fTEMView.PlayerCommandChanged
        Select Case cmd
            Case frmTEMView.PlayerCommand.StartPlay
                oMySession.Activity.RecordStudentTrack = False
                oMySession.Activity.CollectStudentTrack = False
                oMySession.State = GUICommon.Enums.SessionStates.Playing

            Case frmTEMView.PlayerCommand.StartRecord
                If fTEMView.State.Equals(GUICommon.TEMActivity.TestState.Dialog_Play) Then
                    OpenGroupAudios(True)
                End If

                SendStateChangeInfoToUsers(fTEMView.State)
                oMySession.Activity.RecordStudentTrack = True
                oMySession.Activity.CollectStudentTrack = True
                oMySession.State = GUICommon.Enums.SessionStates.Playing

            Case frmTEMView.PlayerCommand.StopPlay
                oMySession.State = GUICommon.Enums.SessionStates.Stopped
                ' The none source is looked up in AUDIOSOURCES using its type converted to a
                ' string key.
                oMySession.AudioSource = CType(AUDIOSOURCES.Items( _
                        Convert.ToString(AUDIOSOURCES.AUDIOSOURCETYPE_NONE)), _
                                clsAudioSource)
            Case frmTEMView.PlayerCommand.PausePlay

        End Select
    End Sub
    
    ''' <summary>
    ''' No checks run here; the button is enabled only after retelling completes.
    ''' </summary>
    Private Sub btnImpromptu_ButtonMouseClick(ByVal sender As Object) Handles btnImpromptu.ButtonMouseClick
        ChangeTestState(GUICommon.TEMActivity.TestState.Impromptu_Ready)
    End Sub

    ''' <summary>
    ''' The count is checked again right before pairing, because MakeGroups would leave an odd last
    ''' student without a pair.
    ''' </summary>
    Private Sub btnDialog_Click(ByVal sender As Object) Handles btnDialog.ButtonMouseClick
        If IsOddParticipants() Then
            btnDialog.ButtonState = CmdButton.CmdButton.ButtonStateType.StateOff
            Exit Sub
        End If

        ChangeTestState(GUICommon.TEMActivity.TestState.Dialog_PairsMade)
    End Sub
#End Region

End Class
