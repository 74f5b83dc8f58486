' Runs the tutor side of a TEM8 oral test. It lays out two stacked panels: prerequisites (student
' IDs and institute data) and test execution (English to Chinese, Chinese to English, then a
' comment part). ChangeTestState drives the steps, and each step sends a state message to every
' accepted student. The test panel is enabled only once the institute step has succeeded and every
' student holds a unique 14-character ID. Each test part opens frmTEMView modally and enables the
' next part on OK; the last part also writes the results to the database. Shared state lives in
' m_CurrentState, m_TEMInfo, m_bAskFromAll and DuplicateStudIDCollection.
Imports GUICommon.TEMActivity
Imports STM.Messages
Imports NCommon
Imports ICSharpCode.SharpZipLib.Core

Public Class clsTEM8ActivityView
    Inherits clsActivityView

    ''' <summary>
    ''' Each BG panel frames an inner panel that is inset by 1 px on each side, so the BG colour
    ''' shows as a thin border around the inner panel.
    ''' </summary>
    Private pnlPrereqBG As New Panel , pnlPrereq As New Panel
    Private pnlTestBG As New Panel , pnlTest As New Panel
    Private lblPrereqTitle As New Label , lblTestTitle As New Label
    Private lblIdentification As New Label , lblEnCh As New Label , lblChEn As New Label , lblComment As New Label
    Private WithEvents btnStudID As New CmdButton.CmdButton
    Private WithEvents btnInstituteID As New CmdButton.CmdButton
    Private WithEvents btnEnCh As New CmdButton.CmdButton
    Private WithEvents btnChEn As New CmdButton.CmdButton
    Private WithEvents btnComment As New CmdButton.CmdButton
    ''' <summary>
    ''' Set by ChangeTestState. PlayerCommandChanged reads it to decide what a record command means
    ''' while a test dialog is open.
    ''' </summary>
    Private m_CurrentState As TestState = TestState.None
    ''' <summary>
    ''' Holds the test data for the whole activity. The same object is handed to fTEMView for every
    ''' step and, after an OK, stored in the session's TEMInfo.
    ''' </summary>
    Private m_TEMInfo As New clsTEMInfo
    ''' <summary>
    ''' Temporary TestID put on students while their ID is awaited. IsIDsCleared treats it as empty,
    ''' IsIDsReady treats it as not ready, and a selective inquiry resends to users who still hold
    ''' it. CultureChanged sets it, so comparisons use the text of the current culture.
    ''' </summary>
    Private m_sEnteringText As String = ""
    ''' <summary>
    ''' Set to True only after the institute dialog returns OK, the collection folder is created and
    ''' the database is initialized. Together with IsIDsReady it gates the test panel.
    ''' </summary>
    Private m_bInstituteInfoOK As Boolean
    ''' <summary>
    ''' True means the next ID inquiry resets and asks every student. False means only students with
    ''' a placeholder, an empty ID or a duplicate ID are asked. ReRequestIDMessage,
    ''' ShowIDsNotReadyMessage and the student ID button handler all change it.
    ''' </summary>
    Private m_bAskFromAll As Boolean = True
    ''' <summary>
    ''' Keyed by user ID string and holding the clsUser. IsIDsReady clears it on every call and
    ''' refills it only when all IDs are 14 characters long and some of them repeat.
    ''' </summary>
    Private DuplicateStudIDCollection As New System.Collections.SortedList

    ''' <summary>
    ''' Cached from Session at the end of Initialize. Most members use it without a Nothing check;
    ''' UpdateStudentTestIDs is the exception.
    ''' </summary>
    Private oMySession As clsSession
    Private m_iGroupLabelCounter As Integer
    Private myGroups As New System.Collections.SortedList

    ''' <summary>
    ''' Initialized with the collection folder in the institute handler, then used by UpdateDatabase
    ''' when the comment part finishes.
    ''' </summary>
    Private m_DB As New clsTEMDbController

    #Region "Initialize routines"

    ''' <summary>
    ''' Builds the layout top-down. Each control is placed from the bottom edge of the one above it,
    ''' so both inner panels and their BG panels are sized only after all their children are placed.
    ''' The method then enters the None state and applies the localized texts.
    ''' </summary>
    Public Overloads Overrides Sub Initialize()
        MyBase.Initialize()
        'hide topline and bottomline 
        Me.lblTopline1.Visible = False
        Me.lblTopline2.Visible = False
        Me.lblBottomLine1.Visible = False
        Me.lblBottomLine2.Visible = False

        With pnlPrereqBG
            .Parent = MyBase.picActBG
            .Location = New Point(0, 10)
            ' The height of 350 is provisional; it is recomputed below from the inner panel.
            .Size = New Size(.Parent.Width, 350)
            ' this is BG -> color like media cont.BG
            .BackColor = Me.picMediaControlsBG.BackColor
        End With

        With lblPrereqTitle
            .Parent = Me.pnlPrereqBG
            .Dock = DockStyle.Top
            .TextAlign = ContentAlignment.MiddleCenter
            .Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        End With

        With pnlPrereq
            .Parent = Me.pnlPrereqBG
            .Location = New Point(1, (lblPrereqTitle.Height + 1))
            .Width = .Parent.Width - 2
            .BackColor = Me.Session.View.picSesBG.BackColor
        End With

        With Me.lblIdentification
            .Parent = pnlPrereq
            .Location = New Point(21, 5)
            .TextAlign = ContentAlignment.BottomLeft
        End With

        With Me.btnStudID
            .Parent = pnlPrereq
            ' ChangeTestState later switches this icon index between 78 and 79 depending on
            ' whether the button is enabled, and sets 37 or 77 once the IDs are done.
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.PushButtonOnly
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 78
            .ButtonIconLocation = New Point(btnStudID.ButtonIconLocation.X, 2)
            .Location = New Point(lblIdentification.Left, lblIdentification.Top + lblIdentification.Height + 3)
        End With

        With Me.btnInstituteID
            .Parent = pnlPrereq
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.PushButtonOnly
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 78
            .ButtonIconLocation = New Point(btnStudID.ButtonIconLocation.X, 2)
            .Location = New Point(btnStudID.Left, btnStudID.Top + btnStudID.Height + 5)
        End With

        ' The media source caption and combo belong to the base class. They are re-parented into
        ' the prerequisites panel and stay hidden until the institute button has been handled.
        With Me.lblMediaSourceCaption
            .Parent = Me.pnlPrereq
            .Location = New Point(btnInstituteID.Left, btnInstituteID.Top + btnInstituteID.Height + 15)
            .TextAlign = ContentAlignment.BottomLeft
            .Visible = False
        End With
        With MyBase.cboxMediaSources
            .Parent = Me.pnlPrereq
            .Location = New Point(lblMediaSourceCaption.Left, lblMediaSourceCaption.Top + lblMediaSourceCaption.Height + 3)
            .Width = btnInstituteID.Width
            .Visible = False
        End With

        With Me.picMediaControlsBG
            .Parent = Me.pnlPrereq
            .Location = New Point(0, cboxMediaSources.Top + cboxMediaSources.Height + 5)
            .Width = .Parent.Width - 2
            .Visible = False
        End With

        ' The inner panel ends below the hidden media controls, so their space is reserved before
        ' they are shown.
        Me.pnlPrereq.Height = Me.picMediaControlsBG.Top + Me.picMediaControlsBG.Height + 2
        Me.pnlPrereqBG.Height = Me.pnlPrereq.Top + Me.pnlPrereq.Height + 2

        With pnlTestBG
            .Parent = MyBase.picActBG
            ' Starts disabled, 20 px below the prerequisites block. ChangeTestState(TestIDDone) or
            ' the institute handler enables it once IsPrerequisitesReady is True.
            .Location = New Point(0, pnlPrereqBG.Top + pnlPrereqBG.Height + 20)
            .Size = New Size(.Parent.Width, 250)
            .BackColor = Me.picMediaControlsBG.BackColor
            .Enabled = False
        End With

        With lblTestTitle
            .Parent = Me.pnlTestBG
            .Dock = DockStyle.Top
            .TextAlign = ContentAlignment.MiddleCenter
            .Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        End With

        With pnlTest
            .Parent = Me.pnlTestBG
            .Location = New Point(1, (lblPrereqTitle.Height + 1))
            .Width = .Parent.Width - 2
            .BackColor = Me.Session.View.picSesBG.BackColor
        End With

        With Me.lblEnCh
            .Parent = pnlTest
            .Location = New Point(21, 5)
            .TextAlign = ContentAlignment.BottomLeft
            .Width = .Parent.Width - .Left
        End With

        With Me.btnEnCh
            .Parent = pnlTest
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.PushButtonOnly
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 79
            .ButtonIconLocation = New Point(btnStudID.ButtonIconLocation.X, 2)
            .Location = New Point(lblEnCh.Left, lblEnCh.Top + lblEnCh.Height + 3)
        End With

        With Me.lblChEn
            .Parent = pnlTest
            .Location = New Point(btnEnCh.Left, btnEnCh.Top + btnEnCh.Height + 10)
            .TextAlign = ContentAlignment.BottomLeft
            .Width = .Parent.Width - .Left
        End With

        With Me.btnChEn
            .Parent = pnlTest
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.PushButtonOnly
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 79
            .ButtonIconLocation = New Point(btnStudID.ButtonIconLocation.X, 2)
            .Location = New Point(lblChEn.Left, lblChEn.Top + lblChEn.Height + 3)
            ' The later parts start disabled and are enabled in order: btnChEn after the English
            ' to Chinese dialog returns OK, btnComment after the Chinese to English dialog returns
            ' OK.
            .Enabled = False
        End With

        With Me.lblComment
            .Parent = pnlTest
            .Location = New Point(btnChEn.Left, btnChEn.Top + btnChEn.Height + 10)
            .TextAlign = ContentAlignment.BottomLeft
            .Width = .Parent.Width - .Left
        End With

        With Me.btnComment
            .Parent = pnlTest
            .ButtonImageList = BRAND.ilstButton150_20
            .ButtonClickBehavior = CmdButton.CmdButton.ButtonClickBehaveType.PushButtonOnly
            .ButtonIconList = BRAND.ilstButtonIcons
            .ButtonIconIndex = 79
            .ButtonIconLocation = New Point(btnStudID.ButtonIconLocation.X, 2)
            .Location = New Point(lblComment.Left, lblComment.Top + lblComment.Height + 3)
            .Enabled = False
        End With

        ' 20 px of padding below the last button, then the BG panel grows to wrap the inner panel
        ' plus its 2 px border.
        Me.pnlTest.Height = Me.btnComment.Top + Me.btnComment.Height + 20
        Me.pnlTestBG.Height = Me.pnlTest.Top + Me.pnlTest.Height + 2

        ' Must run before any member that dereferences oMySession directly, such as the ID checks
        ' and the message senders.
        Me.oMySession = Me.Session

        ' The None state enables the student ID button only when APPMODEL reports a connection,
        ' and keeps the test panel disabled.
        ChangeTestState(TestState.None)

        ' Also sets m_sEnteringText, which must hold the localized placeholder before any ID
        ' inquiry compares or assigns it.
        Me.CultureChanged()

        Me.btnStudID.Focus()
    End Sub

    #End Region

    #Region "Dispose"

    ''' <summary>
    ''' Runs the managed cleanup first, then the base disposal, then suppresses finalization for
    ''' this instance.
    ''' </summary>
    Overrides Sub Dispose()

        Dispose(True)

        MyBase.Dispose()

        GC.SuppressFinalize(Me)
    End Sub ' Dispose

    ''' <summary>
    ''' Student-side cleanup comes before the controls are disposed. Every accepted user's TestID is
    ''' emptied, the TEM property is removed from the session, and every student receives TestPause.
    ''' Needs oMySession from Initialize, because it is dereferenced without a check.
    ''' </summary>
    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' delete students ID info
            UpdateStudentTestIDs("")

            Me.oMySession.RemoveSTMProperty("Activities/TEM", True)
            SendStateChangeInfoToUsers(TestState.TestPause)

            Me.oMySession.TEMInfo = Nothing

            Me.m_TEMInfo = Nothing

            ' dispose views
            btnStudID.Dispose()
            btnInstituteID.Dispose()
            btnEnCh.Dispose()
            btnChEn.Dispose()
            btnComment.Dispose()
            Me.btnEndActivity.Dispose()
            Me.btnStartActivity.Dispose()
            Me.lblPrereqTitle.Dispose()
            Me.lblTestTitle.Dispose()
            Me.lblIdentification.Dispose()
            Me.lblEnCh.Dispose()
            Me.lblChEn.Dispose()
            Me.lblComment.Dispose()
            Me.pnlTest.Dispose()
            Me.pnlPrereq.Dispose()
            Me.pnlPrereqBG.Dispose()
            Me.pnlTestBG.Dispose()
            Me.DuplicateStudIDCollection.Clear()

            ' fTEMView is created lazily by the first step that needs it, so it may not exist yet.
            If Not Me.fTEMView Is Nothing Then
                Me.fTEMView.Dispose()
                Me.fTEMView = Nothing
            End If
        End If
    End Sub

    #End Region

    #Region "Update culture"

    ''' <summary>
    ''' Re-localizes every caption and also resets m_TEMInfo.TestName and the ID placeholder text.
    ''' </summary>
    Friend Overrides Sub CultureChanged()

        MyBase.CultureChanged()

        m_sEnteringText = LOCAL.Text("ACT_AP_WAITINGID", "Waiting for ID...")
        m_TEMInfo.TestName = LOCAL.Text("TEM8_TITLE", "TEM8 Oral test")

        Me.lblPrereqTitle.Text = LOCAL.Text("TEM_PREREQ", "Prerequisites")
        Me.lblIdentification.Text = LOCAL.Text("TEM_IDENTIFICATION", "Identifications")
        Me.btnStudID.ButtonText = LOCAL.Text("TEM_BTN_STUDID", "Students")
        Me.btnStudID.ButtonToolTip = LOCAL.Text("TEM_TTIP_STUDID", "Sends ID requests to students and waits until all students has entered required info")
        Me.btnInstituteID.ButtonText = LOCAL.Text("TEM_BTN_INSTITUTE", "Institute")
        Me.btnInstituteID.ButtonToolTip = LOCAL.Text("TEM_TTIP_INSTITUTE", "Opens view for Tutor to enter institute related information")

        Me.lblTestTitle.Text = LOCAL.Text("TEM_EXECUTETEST", "Executing the test")
        Me.lblEnCh.Text = LOCAL.Text("TEM_EN_TO_CH", "English to Chinese")
        Me.btnEnCh.ButtonText = LOCAL.Text("TEM_BTN_START", "Start")
        Me.btnEnCh.ButtonToolTip = LOCAL.Text("TEM_TTIP_EN_TO_CH", "Opens view for Tutor to execute the English to Chinese interpret part of the test")

        Me.lblChEn.Text = LOCAL.Text("TEM_CH_TO_EN", "Chinese to English")
        Me.btnChEn.ButtonText = LOCAL.Text("TEM_BTN_START", "Start")
        Me.btnChEn.ButtonToolTip = LOCAL.Text("TEM_TTIP_CH_TO_EN", "Opens view for Tutor to execute the Chinese to English interpret part of the test")

        Me.lblComment.Text = LOCAL.Text("TEM_COMMENT", "Comment")
        Me.btnComment.ButtonText = LOCAL.Text("TEM_BTN_START", "Start")
        Me.btnComment.ButtonToolTip = LOCAL.Text("TEM_TTIP_COMMENT", "Opens view for Tutor to execute the commenting part of the test")

    End Sub
    #End Region

    #Region "Status check Private methods"

    ''' <summary>
    ''' Returns True when every accepted user's TestID is empty or equals the placeholder; an empty
    ''' user list also gives True. For example, IDs {"", placeholder} give True, but one user
    ''' holding any typed ID gives False.
    ''' </summary>
    Private Function IsIDsCleared() As Boolean
        'sorted list to hold current user list
        Dim SoLUsers As New SortedList(Of String, clsUser)
        SoLUsers = Me.oMySession.Controller.GetAcceptedUsers()

        '^- all id's empty, return true 
        For Each tempUSer As clsUser In SoLUsers.Values
            If tempUSer.TestID.Length > 0 Then
                If tempUSer.TestID.Equals(m_sEnteringText) = False Then
                    'at least one id is different than quess string->all id is not clear!
                    Return False
                End If
            End If
        Next

        'all id's cleared
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when there is at least one user, every TestID is exactly 14 characters
    ''' long and differs from the placeholder, and no two users share an ID. Only the length is
    ''' checked, not the characters. An early False for a short or placeholder ID leaves
    ''' DuplicateStudIDCollection empty even if other IDs repeat.
    ''' </summary>
    Private Function IsIDsReady() As Boolean
        'sorted list to hold current user list
        Dim SolUsers As New SortedList(Of String, clsUser)
        SolUsers = Me.oMySession.Controller.GetAcceptedUsers()

        'if there is not students, then return false
        If SolUsers.Count = 0 Then
            Return False
        End If

        'clear temp item collection
        Dim ItemIDcollection As New SortedList(Of String, clsUser)
        Dim DuplicateIDcollection As New SortedList(Of String, clsUser)
        ' Cleared on every call, so the duplicate set always reflects the latest check and never
        ' collects stale entries.
        Me.DuplicateStudIDCollection.Clear()


        '^- check if all entered right amount of digits and any matches
        For Each tempUSer As clsUser In SolUsers.Values
            If tempUSer.TestID.Length = 14 Then
                ' student did enter the 14 digits -> check if it's the "Waiting for ID..."
                If tempUSer.TestID.Equals(m_sEnteringText) Then
                    ' all digits entered but it is to be changed
                    Return False
                End If
                ' Example: A and B both hold "11111111111111" and C holds "22222222222222". A's
                ' and C's IDs go into ItemIDcollection, B's repeat puts the shared ID into
                ' DuplicateIDcollection once, and the method returns False after
                ' UpdateDuplicateStudentsCollection records both A and B.
                If ItemIDcollection.ContainsKey(tempUSer.TestID) Then
                    ' duplicate!
                    If DuplicateIDcollection.ContainsKey(tempUSer.TestID) = False Then
                        DuplicateIDcollection.Add(tempUSer.TestID, tempUSer)
                    End If
                Else
                    ' TestID not yet encountered
                    ItemIDcollection.Add(tempUSer.TestID, tempUSer)
                End If
            Else
                ' either not 14 digits or not yet edited
                Return False
            End If
        Next

        ' check for duplicates and them to DublicateIDcollection 
        If DuplicateIDcollection.Count.Equals(0) Then
            ' no matches found => IDs ok
            Return True
        Else
            ' update Item DuplicateStudIDCollection
            UpdateDuplicateStudentsCollection(DuplicateIDcollection)
            Return False
        End If

    End Function

    ''' <summary>
    ''' The institute flag is tested first. When it is False, IsIDsReady is not called, so the
    ''' duplicate set is not refreshed by this check.
    ''' </summary>
    Private Function IsPrerequisitesReady() As Boolean
        '^- is institute data ok 
        If Me.m_bInstituteInfoOK = False Then
            Return False
        End If

        ' is ID info OK
        Return IsIDsReady()
    End Function

    ''' <summary>
    ''' Asks for confirmation only when the session's audio source ID equals the none type. OK or
    ''' any other source returns True; Cancel returns False.
    ''' </summary>
    Private Function IsMediasourceOK() As Boolean
        '^- check if set to none ->info and back to setting
        If Session.AudioSource.ID.Equals(AUDIOSOURCES.AUDIOSOURCETYPE_NONE) Then
            If MessageBox.Show(LOCAL.Text("TEM_DLG_NOSOURCE", "Selected mediasource is currently none. Are you sure you want to execute the test without a mediasource?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.Cancel Then
                Return False
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Maps each duplicated TestID back to every accepted user who holds it, keyed by user ID, so
    ''' each user is added once. SendIDRequestToUsers then asks these users again during a selective
    ''' inquiry.
    ''' </summary>
    Private Sub UpdateDuplicateStudentsCollection(ByVal DuplicateIDCollection As SortedList(Of String, clsUser))
        Dim i As Integer
        Dim tempUser As clsUser

        ' new sorted list to hold current user list
        Dim SolUsers As New SortedList(Of String, clsUser)
        SolUsers = Me.oMySession.Controller.GetAcceptedUsers()

        ' add item to DuplicateStudIDCollection
        For Each tempUser In SolUsers.Values
            For i = 0 To DuplicateIDCollection.Count - 1
                If tempUser.TestID.Equals(DuplicateIDCollection.Keys(i)) Then
                    If Me.DuplicateStudIDCollection.ContainsKey(tempUser.ID.ToString) = False Then
                        Me.DuplicateStudIDCollection.Add(tempUser.ID.ToString, tempUser)
                    End If

                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' On OK it forces m_bAskFromAll to True; on Cancel it leaves the flag as it was.
    ''' </summary>
    Private Function ReRequestIDMessage() As Boolean
        ' return true if ID's are requested from all, false otherwise
        If MessageBox.Show(LOCAL.Text("ACT_AP_DLG_ALL_READY", "All students have already entered their ID's. Would you like to clear existing ID's and make a new query?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.Cancel Then
            Return False
        Else
            Me.m_bAskFromAll = True
            Return True
        End If
    End Function

#End Region

    ''' <summary>
    ''' Runs whether the connection was gained or lost. It wipes all TestIDs and returns to None,
    ''' where the student ID button follows APPMODEL.Connected. m_bInstituteInfoOK is not reset
    ''' here.
    ''' </summary>
    Friend Overrides Sub ConnectionChanged(ByVal bConnected As Boolean)
        Me.UpdateStudentTestIDs("")
        ChangeTestState(TestState.None)
    End Sub

#Region "UpdateStudentTestIDs and ChangeTestState private sub"
    ''' <summary>
    ''' Overwrites the TestID of every accepted user, not only missing ones. Nothing is treated as
    ''' an empty string, and nothing happens when there is no session.
    ''' </summary>
    Private Sub UpdateStudentTestIDs(ByVal sText As String)

        '^-  updates all currentstudents testid to sText, if missing
        Dim TempSoL As New SortedList(Of String, clsUser)

        '^- security check on sText value
        If sText Is Nothing Then sText = ""

        If Not Me.oMySession Is Nothing Then
            TempSoL = Me.oMySession.Controller.GetAcceptedUsers()
            For Each tempUsr As clsUser In TempSoL.Values
                tempUsr.TestID = sText
            Next
        End If
    End Sub

    ''' <summary>
    ''' The central step machine. m_CurrentState is set before the Select, so the broadcasts inside
    ''' each branch send the new state. Player events raised while a test dialog is open also see
    ''' the new state.
    ''' </summary>
    Private Sub ChangeTestState(ByVal iState As TestState)
        Dim bConnected As Boolean = APPMODEL.Connected
        m_CurrentState = iState

        Select Case iState
            Case TestState.None
                With btnStudID
                    .Enabled = bConnected
                    If .Enabled Then
                        .ButtonIconIndex = 78
                    Else
                        .ButtonIconIndex = 79
                    End If
                    .ButtonState = CmdButton.CmdButton.ButtonStateType.OUT
                End With
                Me.pnlPrereqBG.Enabled = True
                Me.pnlTestBG.Enabled = False

            ' The button is held IN to show that the inquiry is running. StudentIDChanged or a
            ' second click on the button ends it.
            Case TestState.TestIDInquiry
                If m_bAskFromAll Then
                    ' reset all students ID to temporary init value, disables Dates panel
                    UpdateStudentTestIDs(m_sEnteringText)
                    ' sends ID inquiry to all students in session 
                    Me.SendIDRequestToUsers(True)
                Else
                    ' sends ID inquiry to students with mis-formatted IDs
                    Me.SendIDRequestToUsers(False)
                End If
                btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.IN
            ' The test panel is enabled only when the institute data is also ready. Otherwise it
            ' stays disabled until the institute handler re-checks the prerequisites.
            Case TestState.TestIDDone
                If btnStudID.Enabled Then
                    btnStudID.ButtonIconIndex = 37
                Else
                    btnStudID.ButtonIconIndex = 77
                End If
                ' enable answers section if prerequisites are ready
                If Me.IsPrerequisitesReady Then
                    btnEnCh.ButtonIconIndex = 78
                    Me.pnlTestBG.Enabled = True
                End If

            ' Locks the prerequisites, tells students the part has started, and shows the test
            ' dialog modally. On OK it turns on student track recording and collection, stores
            ' m_TEMInfo in the session, stops the session and enables the Chinese to English part.
            ' On Cancel it unlocks the prerequisites. Either way students then receive TestPause.
            Case TestState.EtoCStart
                ' disable prerequisites selection
                Me.pnlPrereqBG.Enabled = False

                ' Send state change to all students
                Me.SendStateChangeInfoToUsers(Me.m_CurrentState)

                ' Set test state, to be used in TEM info storage
                Me.m_TEMInfo.TestState = GUICommon.TEMActivity.TestState.EtoCStart

                ' Display tutor view, player always stopped in this state
                If Me.fTEMView Is Nothing Then
                    Me.fTEMView = New frmTEMView
                End If
                Me.fTEMView.TEMInfo = Me.m_TEMInfo

                Dim res As DialogResult
                res = Me.fTEMView.ShowDialog()
                ' Saves the player position after the dialog closes, whatever its result. The
                ' Chinese to English part restores this position before showing its own dialog.
                Me.UpdatePlayerPosition(True)

                If res = Windows.Forms.DialogResult.OK Then
                    ' we're ready to start streaming
                    Me.oMySession.Activity.RecordStudentTrack = True
                    Me.oMySession.Activity.CollectStudentTrack = True

                    ' Save new TEM info to Session object
                    Me.oMySession.TEMInfo = Me.m_TEMInfo
                    Me.oMySession.State = SessionStates.TestStop

                    Me.btnEnCh.ButtonIconIndex = 37
                    Me.btnEnCh.Enabled = False
                    Me.btnChEn.Enabled = True
                    Me.btnChEn.ButtonIconIndex = 78
                Else
                    Me.pnlPrereqBG.Enabled = True
                End If
                ' put state property to TestPause state
                Me.SendStateChangeInfoToUsers(TestState.TestPause)
                Me.btnEnCh.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT

            ' Unlike the first part, this does not touch the prerequisites panel. A Cancel leaves
            ' btnChEn enabled so the part can be retried.
            Case TestState.CtoEStart
                ' Send state change to all students
                Me.SendStateChangeInfoToUsers(Me.m_CurrentState)

                ' Set test state, to be used in TEM info storage
                Me.m_TEMInfo.TestState = GUICommon.TEMActivity.TestState.CtoEStart

                ' Display tutor view, player always stopped in this state
                If Me.fTEMView Is Nothing Then
                    Me.fTEMView = New frmTEMView
                End If

                ' Restores the position saved after the English to Chinese dialog closed.
                Me.UpdatePlayerPosition(False)

                Me.fTEMView.TEMInfo = Me.m_TEMInfo
                Dim res As DialogResult
                res = Me.fTEMView.ShowDialog()
                If res = Windows.Forms.DialogResult.OK Then
                    ' we're ready to start streaming
                    Me.oMySession.Activity.RecordStudentTrack = True
                    Me.oMySession.Activity.CollectStudentTrack = True

                    ' Save new TEM info to Session object
                    Me.oMySession.TEMInfo = Me.m_TEMInfo
                    Me.oMySession.State = SessionStates.TestStop

                    Me.btnChEn.ButtonIconIndex = 37
                    Me.btnChEn.Enabled = False
                    Me.btnComment.Enabled = True
                End If
                ' put state property to TestPause state
                Me.SendStateChangeInfoToUsers(TestState.TestPause)
                Me.btnChEn.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT

            ' Forces the audio source to none before showing the dialog. Unlike the other parts,
            ' this branch sends no start message itself; students get their states from the
            ' dialog's InternalStateChanged and player events.
            Case TestState.CommentStart
                ' Set audio source correctly
                Session.AudioSource = AUDIOSOURCES.Items(AUDIOSOURCES.AUDIOSOURCETYPE_NONE.ToString())

                ' Set test state, to be used in TEM info storage
                Me.m_TEMInfo.TestState = GUICommon.TEMActivity.TestState.CommentStart

                ' Display tutor view, player always stopped in this state
                If Me.fTEMView Is Nothing Then
                    Me.fTEMView = New frmTEMView
                End If
                Me.fTEMView.TEMInfo = Me.m_TEMInfo
                Dim res As DialogResult
                res = Me.fTEMView.ShowDialog()
                If res = Windows.Forms.DialogResult.OK Then
                    ' Save new TEM info to Session object
                    Me.m_TEMInfo.TestState = TestState.CommentStart
                    Me.Session.TEMInfo = Me.m_TEMInfo
                    Me.oMySession.State = GUICommon.Enums.SessionStates.TestStop
                    Me.btnComment.ButtonIconIndex = 37
                    Me.btnComment.Enabled = False
                End If
                ' put state property to TestPause state
                Me.SendStateChangeInfoToUsers(TestState.TestPause)
                Me.btnComment.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT

                ' Save test results to database
                If res = Windows.Forms.DialogResult.OK Then
                    If Me.UpdateDatabase Then
                        If MessageBox.Show(LOCAL.Text("TEM_DLG_TEM8DONE", "TEM8 Oral test has been completed successfully. Would you like to open the collection folder now?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.Yes Then
                            ' Open collection folder in Windows Explorer
                            Dim starter As New clsProcessStarter(Me.m_TEMInfo.CollectionFolder)
                        End If
                    End If
                End If
            ' These states only update m_CurrentState; they have no branch action.
            Case TestState.TestReady
            Case TestState.TestRecord
        End Select

        ' Assigned again so the requested state is the final value, even if something run during
        ' the branch reassigned it.
        Me.m_CurrentState = iState

    End Sub

    'this procedure updates BrandPlayer position 
    'SaveCurrentPos =True to save to CurrentPos variable
    'SaveCurrentPos =False to restore player position from CurrentPos
    Private CurrentPos As Long
    ''' <summary>
    ''' Called only by the two interpreting parts: save after the English to Chinese dialog, restore
    ''' before the Chinese to English dialog. The field keeps the value between the two calls.
    ''' </summary>
    Private Sub UpdatePlayerPosition(ByVal bSaveCurrentPos As Boolean)
        If bSaveCurrentPos Then
            ' gets playerposition LongProperty to CurrentPos
            MySTM.Statemanager.PlayerOperations.GetPropertyInt(TProperty.Audio_Pos, CurrentPos, 0)
        Else
            'sets playerposition LongProperty to CurrentPos
            MySTM.Statemanager.PlayerOperations.SetPropertyInt(TProperty.Audio_Pos, CurrentPos, 0)
        End If
    End Sub

    ''' <summary>
    ''' Adds one student record per accepted user, sorted by group, then one institute record. A
    ''' failure shows a warning naming the participant or institute and does not stop the loop. The
    ''' result is False if any single insert failed.
    ''' </summary>
    Private Function UpdateDatabase() As Boolean

        Dim oUser As clsUser
        Dim SoLUsers As New SortedList(Of String, clsUser)
        Dim bRet As Boolean = True          ' return value of method

        SoLUsers = Sort_UsersList(Me.oMySession.Controller.GetAcceptedUsers, UserSortMode.Group)
        For Each oUser In SoLUsers.Values
            'check success of every db operation
            If Not Me.m_DB.AddStudentRecord(oUser) Then
                ' adding a student record failed
                Dim sStudInfo As String = LOCAL.Text("TEM_DLG_STUDREC_ERR", "Adding partcipant record to database failed.") _
                & vbNewLine _
                & LOCAL.Text("TEM_DLG_STUDNAME", "Participant's name:") & " " & oUser.Name
                MessageBox.Show(sStudInfo, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                bRet = False
            End If
        Next

        'check success of every db operation
        If Not Me.m_DB.AddUniversityRecord(Me.m_TEMInfo.InstituteName) Then
            ' adding a university record failed
            Dim sUniversityInfo As String = LOCAL.Text("TEM_DLG_INSTITUTEREC_ERR", "Adding institute record to database failed.") _
            & vbNewLine _
            & LOCAL.Text("TEM_DLG_INSTNAME", "Institute name:") & " " & Me.m_TEMInfo.InstituteName
            MessageBox.Show(sUniversityInfo, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            bRet = False
        End If

        Return bRet

    End Function

#End Region

    ''' <summary>
    ''' The IsIDsReady call also refreshes DuplicateStudIDCollection, which must happen before the
    ''' duplicate count is read on the next line. The dialog's AskFromAll is copied back into
    ''' m_bAskFromAll on OK and on Cancel.
    ''' </summary>
    Private Function ShowIDsNotReadyMessage() As Boolean
        ' Show user ID close dialog,
        ' return true if operation can continue, false if it should be cancelled.
        Dim bOK As Boolean = True
        Dim oDlg As New frmStudIDCloseDialog

        oDlg.AskFromAll = Me.IsIDsReady
        oDlg.DuplicateIDsFound = Not Me.DuplicateStudIDCollection.Count.Equals(0)

        oDlg.ShowDialog()

        If oDlg.DialogResult = Windows.Forms.DialogResult.Cancel Then
            bOK = False
        End If
        Me.m_bAskFromAll = oDlg.AskFromAll
        oDlg.Dispose()
        oDlg = Nothing

        Return bOK
    End Function

    ''' <summary>
    ''' With bSendToAll True, every accepted user is asked. Otherwise only users whose TestID is the
    ''' placeholder, is empty or is listed as a duplicate are asked. bSend is reset to bSendToAll at
    ''' the end of each iteration, so one user's choice never carries over to the next.
    ''' </summary>
    Private Sub SendIDRequestToUsers(ByVal bSendToAll As Boolean)
        Dim oUser As clsUser
        Dim bSend As Boolean

        ' Get student list
        Dim SolUsers As New SortedList(Of String, clsUser)
        bSend = bSendToAll

        SolUsers = Me.oMySession.Controller.GetAcceptedUsers()

        ' Example with bSendToAll False: A has placeholder, B has a valid unique ID, C is in the
        ' duplicate set. A and C are unlocked, stripped of the TEM property, reset to the
        ' placeholder and sent TestIDInquiry; B is skipped.
        For Each oUser In SolUsers.Values
            If bSend = False Then
                ' Inititally set
                bSend = oUser.TestID.Equals(m_sEnteringText) Or (oUser.TestID.Length = 0) _
                Or Me.DuplicateStudIDCollection.ContainsKey(oUser.ID.ToString)
            End If

            If bSend Then
                ' send enter ID and remove additional properties from students,
                oUser.SetSTMProperty("player_locked", 0, True, False)
                oUser.RemoveSTMProperty("Activities/TEM", True)

                ' Change temporary IDs
                oUser.TestID = m_sEnteringText
                Me.SendStateChangeInfoToStudent(oUser, TestState.TestIDInquiry)

            End If
            bSend = bSendToAll
        Next
    End Sub

    ''' <summary>
    ''' Broadcasts the same state to every accepted user, one message each through
    ''' SendStateChangeInfoToStudent.
    ''' </summary>
    Private Sub SendStateChangeInfoToUsers(ByVal state As GUICommon.TEMActivity.TestState)
        '  Send state change info to all students
        Dim SolUsers As New SortedList(Of String, clsUser)
        SolUsers = Me.oMySession.Controller.GetAcceptedUsers
        For Each TempUSer As clsUser In SolUsers.Values
            Me.SendStateChangeInfoToStudent(TempUSer, state)
        Next

    End Sub

    ''' <summary>
    ''' Builds a Hashtable payload for each state. The ID states send the literal 1 as TestState
    ''' plus a DigitCount of 14, which matches the length IsIDsReady requires. CommentTrackDone also
    ''' carries the comment record and prepare times. Every message adds ActivityType 1 and is sent
    ''' as a Test message to the student's STM user after a log line.
    ''' </summary>
    Private Sub SendStateChangeInfoToStudent(ByVal oStud As clsUser, ByVal state As GUICommon.TEMActivity.TestState)
        Dim oMsg As New GUICustomMessage.Message
        Dim ht As New Hashtable

        ' Set correct data depending on state
        Select Case state
            Case TestState.TestIDInquiry, TestState.TestIDDone
                ht.Add("TestState", 1)      ' This is to assure we come always 'top of stack'
                ht.Add("DigitCount", 14)    ' Additional digit count
            Case TestState.CommentTrackDone
                ht.Add("CommentRecordTime", m_TEMInfo.CommentRecordTime)
                ht.Add("CommentPrepareTime", m_TEMInfo.CommentPrepareTime)
                ht.Add("TestState", state)
            Case Else
                ht.Add("TestState", state)
        End Select

        ' Create message
        ht.Add("ActivityType", 1)
        oMsg.Type = GUICustomMessage.MessageType.Test          ' test message
        oMsg.Data = ht

        ' send message
        APPLOG.WriteLine("<- TEM8 info to stud         ID: " & oStud.ID.ToString & "  Info: " & state.ToString)
        MySTM.Statemanager.CommonOperations.SendObject(MySTM.Classroom, oStud.STMUser, oMsg)
    End Sub

#Region "Handler for btnStudID and btnInsituteID ButtonMouseClick event"
    ''' <summary>
    ''' Moves to TestIDDone and pops the button once every ID is ready. Until then nothing changes,
    ''' and the inquiry keeps waiting with the button IN.
    ''' </summary>
    Friend Overrides Sub StudentIDChanged()
        ' check if al ID's entered
        If Me.IsIDsReady Then
            ' we're in requesting state, change to done
            Me.btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT
            Me.ChangeTestState(TestState.TestIDDone)
        End If
    End Sub

    ''' <summary>
    ''' The IN state means the tutor has just pressed the button to start or repeat an inquiry; OUT
    ''' means they pressed it to stop waiting. Each path that abandons the click pops the button
    ''' back OUT.
    ''' </summary>
    Private Sub btnStudID_ButtonMouseClick(ByVal sender As Object) Handles btnStudID.ButtonMouseClick

        If Me.btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.IN Then
            '^- Button state is locked -> disabled again when press occurs

            If Me.IsStudentsInSession = False Then
                Me.btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT
                Exit Sub
            End If

            ' When all IDs are already cleared, the inquiry goes to everyone. When all IDs are
            ' valid, the tutor must confirm a full re-query. Otherwise the tutor's choice in the
            ' not-ready dialog sets m_bAskFromAll. Example: one student typed 14 characters and
            ' another still shows the placeholder, so the not-ready dialog is shown.
            If Me.IsIDsCleared Then
                '^- all IDs are alreade cleared -> ask from all
                Me.m_bAskFromAll = True
            Else
                If Me.IsIDsReady Then
                    ' all id's in correct format and apparently different -> show message
                    If Me.ReRequestIDMessage Then
                        ' pressed OK -> ask new id's from all
                        Me.ChangeTestState(TestState.TestIDInquiry)
                        Exit Sub
                    Else
                        ' pressed cancel -> continue final stage, reset btn and exit sub
                        Me.btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT
                        Exit Sub
                    End If
                Else
                    ' id's not ready -> show message (incomplete ID info) and continue
                    If Me.ShowIDsNotReadyMessage = False Then
                        ' cancel pressed -> stay here
                        Me.btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT
                        Exit Sub
                    End If
                End If
            End If

            ' move to next state
            If Me.IsIDsReady() Then
                If Me.m_bAskFromAll Then
                    Me.ChangeTestState(TestState.TestIDInquiry)
                Else
                    Me.ChangeTestState(TestState.TestIDDone)
                    Me.btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT
                End If
            Else
                Me.ChangeTestState(TestState.TestIDInquiry)
            End If

        Else
            '^- Button state is free, ID query is anabled
            If Me.IsIDsReady = False Then
                '^- id's not ready -> show message (incomplete ID info)
                If ShowIDsNotReadyMessage() Then
                    '^- student started ID inquiry -> pressed stop button
                    ChangeTestState(TestState.TestIDInquiry)
                Else
                    Me.btnStudID.ButtonState = CmdButton.CmdButton.ButtonStateType.IN
                End If
            Else
                Me.ChangeTestState(TestState.TestIDDone)
            End If
        End If


    End Sub

    ''' <summary>
    ''' A collection path is required first. The tutor may open the preferences, but the click ends
    ''' either way and must be repeated.
    ''' </summary>
    Private Sub btnInstituteID_ButtonMouseClick(ByVal sender As Object) Handles btnInstituteID.ButtonMouseClick
        If APPMODEL.StudentFilesCollectionPath.Length = 0 Then
            ' no collectionpath defined, inform user and stay here
            APPLOG.WriteLine("Collection path was NOT defined -> Info to user")
            If MessageBox.Show(LOCAL.Text("TEM_DLG_COLLDIR_ERR", "Collection path has to be defined before test can be done.") _
            & Environment.NewLine & Environment.NewLine _
            & LOCAL.Text("TEM_DLG_COLLDIR_SEL", "Would you like to select it now?"), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = Windows.Forms.DialogResult.OK Then
                APPMODEL.Controller.OpenPreferencesView(frmPreferencies.TabID.Tutor)
            End If
            Me.btnInstituteID.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT
            Exit Sub
        End If

        Dim bRes As Boolean
        ' Base-class check of the stream media files setting; a False result abandons the click.
        bRes = Me.VerifyAndSetStreamMediaFilesSetting()
        If bRes = False Then
            ' user defined cancels operation
            Me.btnInstituteID.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT
            Exit Sub
        End If

        ' show mediafiles and mediacontrol bars
        Me.lblMediaSourceCaption.Visible = True
        MyBase.cboxMediaSources.Visible = True

        ' Collection path exists -> continue
        Me.picMediaControlsBG.Visible = False

        ' render institute query
        If Me.fTEMView Is Nothing Then
            Me.fTEMView = New frmTEMView
        End If

        ' Set test state, to be used in TEM info storage
        Me.m_TEMInfo.TestName = LOCAL.Text("TEM8_TITLE", "TEM8 Oral test")
        Me.m_TEMInfo.TestState = TestState.InstituteQuery
        ' The folder is defaulted only when empty, so a folder chosen in an earlier pass through
        ' the dialog is kept.
        If Me.m_TEMInfo.CollectionFolder.Length = 0 Then
            Me.m_TEMInfo.CollectionFolder = APPMODEL.StudentFilesCollectionPath
        End If

        ' Fill-in tutor view and set to be in TestInfo 
        Me.fTEMView.TEMInfo = Me.m_TEMInfo
        Dim res As DialogResult = Me.fTEMView.ShowDialog()
        ' The institute flag and done icon are set only after the dialog returns OK, the folder is
        ' created and the database initializes. A Cancel leaves the flag at whatever an earlier
        ' pass set.
        If res = Windows.Forms.DialogResult.OK Then
            ' Try creating collection directory for student files.
            If Not CreateDirectory(Me.m_TEMInfo.CollectionFolder, True) Then
                Me.btnInstituteID.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT
                Exit Sub
            End If

            ' Initialize database and tables
            If Not Me.m_DB.Initialize(GUICommon.TEMActivity.ActivityType.TEM8Oral, Me.m_TEMInfo.CollectionFolder) Then
                ' database access error
                MessageBox.Show(LOCAL.Text("TEM_DLG_DBERR", "Initializing the database failed."), BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
                Me.btnInstituteID.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT
                Exit Sub
            End If

            ' Item institute was set -> arrow button up and flag TRUE
            Me.btnInstituteID.ButtonIconIndex = 37
            Me.m_bInstituteInfoOK = True
        End If

        ' free btn
        Me.btnInstituteID.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT

        ' If all other prequisites are ready then enable Test execution panel
        If Me.IsPrerequisitesReady Then
            Me.btnEnCh.ButtonIconIndex = 78
            Me.pnlTestBG.Enabled = True
        End If
    End Sub
#End Region

#Region "Handler for btnEnCh and btnChEn ButtonMouseClick event"
    ''' <summary>
    ''' Only the first test part checks for a none media source; the Chinese to English part starts
    ''' without this check.
    ''' </summary>
    Private Sub btnEnCh_ButtonMouseClick(ByVal sender As Object) Handles btnEnCh.ButtonMouseClick
        ' First check that audio source isn't set to none
        If IsMediasourceOK() = False Then
            'reset btn and exit
            Me.btnEnCh.ButtonState = CmdButton.CmdButton.ButtonStateType.OUT
            Exit Sub
        End If
        ChangeTestState(TestState.EtoCStart)

    End Sub

    ''' <summary>
    ''' Created lazily by the institute or test step that first needs it and reused afterwards. Its
    ''' events are handled below while its dialog is open.
    ''' </summary>
    Private WithEvents fTEMView As frmTEMView

    ''' <summary>
    ''' Forwards each internal state change of the dialog unchanged to every accepted student.
    ''' </summary>
    Private Sub fTEMView_InternalStateChanged(ByVal state As TestState) Handles fTEMView.InternalStateChanged
        Me.SendStateChangeInfoToUsers(state)
    End Sub

    ''' <summary>
    ''' Turns the dialog's player commands into session states and student messages. These
    ''' broadcasts do not change m_CurrentState, so it keeps the step state set by ChangeTestState
    ''' for the whole dialog.
    ''' </summary>
    Private Sub fTEMView_PlayerCommandChanged(ByVal cmd As frmTEMView.PlayerCommand) Handles fTEMView.PlayerCommandChanged
        Select Case cmd
            Case frmTEMView.PlayerCommand.StartPlay
                ' Change state to Played
                Me.SendStateChangeInfoToUsers(TestState.TestReady)
                ' we're ready to start streaming
                Me.oMySession.Activity.RecordStudentTrack = False
                Me.oMySession.Activity.CollectStudentTrack = False
                Me.oMySession.State = SessionStates.TestStart

            Case frmTEMView.PlayerCommand.PausePlay
                ' Pause audio
                Me.oMySession.State = SessionStates.TestPause

            ' The meaning of a record command depends on the part. In the interpreting parts
            ' students are told TestRecord and MySTM.PlayerRecOwnVoice is called. In the comment
            ' part students are told CommentRecord and student track recording starts. In
            ' TestReady or TestRecord nothing happens.
            Case frmTEMView.PlayerCommand.StartRecord
                Select Case Me.m_CurrentState
                    Case TestState.TestReady, TestState.TestRecord
                    Case TestState.EtoCStart, TestState.CtoEStart
                        ' Change state to recording
                        Me.SendStateChangeInfoToUsers(TestState.TestRecord)
                        ' Start to record own voice
                        MySTM.PlayerRecOwnVoice(Me.Session)
                    Case TestState.CommentStart
                        ' Change state to recording
                        Me.SendStateChangeInfoToUsers(TestState.CommentRecord)
                        ' we're ready to start streaming
                        Me.oMySession.Activity.RecordStudentTrack = True
                        Me.oMySession.Activity.CollectStudentTrack = True

                        Me.oMySession.State = SessionStates.TestStart

                End Select
            ' A pause stops with True and a stop with False in PlayerRecOwnVoiceStop. Only the
            ' pause tells students TestReady.
            Case frmTEMView.PlayerCommand.PauseRecord
                ' Change state to ready
                Me.SendStateChangeInfoToUsers(TestState.TestReady)
                ' Pause recording
                MySTM.PlayerRecOwnVoiceStop(Me.Session, True)
            Case frmTEMView.PlayerCommand.StopRecord
                ' Save track and return to stop state.
                MySTM.PlayerRecOwnVoiceStop(Me.Session, False)
            Case frmTEMView.PlayerCommand.StopPlay
        End Select
    End Sub


    ''' <summary>
    ''' No prerequisite or media source check; the button is enabled only after the English to
    ''' Chinese part returned OK.
    ''' </summary>
    Private Sub btnChEn_ButtonMouseClick(ByVal sender As Object) Handles btnChEn.ButtonMouseClick
        Me.ChangeTestState(TestState.CtoEStart)
    End Sub

    ''' <summary>
    ''' Enabled only after the Chinese to English part returned OK; this part ends with the database
    ''' write.
    ''' </summary>
    Private Sub btnComment_Click(ByVal sender As Object) Handles btnComment.ButtonMouseClick
        Me.ChangeTestState(TestState.CommentStart)
    End Sub

#End Region

End Class
