Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports BrandPridelio.TutorCommon.XMLTools
Imports Pridelio.Licensing.ServerClientCommon
Imports Pridelio.Licensing.Common
Imports GUIMessages
Imports System.Globalization
Imports BrandPridelio.TutorCommon.LicenseStatusExtensions
Imports System.IO


Partial Public Class clsSTMController
    Implements IDisposable


#Region " Variables - Properties "

    '------------------------------------------------------------------------
    '       Added to Tutor 4.0 production version : 
    '                                               - context
    '------------------------------------------------------------------------

    'A joined context's state is considered ready when
    '1. sessions state is fetched (ready)
    '2. classroom state 1st phase is fetched (ready)
    '   classroom state 2nd phase is fetched
    'until those are come, the joining student must be behind
    'in a queue of Postponed Students. Call the AddPostponedStudent() to ensure it.
    '
    'AdjustSessions() will remove all Postponed Students from the queue
    '(assuming that the sessions are ready)
    '
    'StudentJoined() will postpone all later joining Students
    'until sessions and this context's states are ready

    '------------------------------------------------------------------------

    '2010-04-30 only for license info

#End Region

    '******************************************************************************************************
    '******************************************************************************************************
    '      PROCEDURE HANDLES EXCLUSIVELY USERS PERSONAL ACTION DURING WORK WITH CLASSROOM
    '                                                       2005-05-05
    '******************************************************************************************************
    Private Sub UserLeftClassroom(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pUser As STM.Objects.IUser)
        ' Only this tutor's own leaving of the corridor clears the corridor list. Other tutors
        ' leaving are only logged.
        If a_pUser.Type = STM.Enums.UserType.USER_TUTOR Then
            If a_pUser.Equals(MYWORKSTATION.STMUser) Then
                ' Outside shutdown the corridor list is still cleared, and the event is logged as
                ' an exception.
                If a_pClassRoom.Equals(Corridor) Then
                    CorridorStudents.Clear()
                    fCorridor.UpdateList()

                    'Tutor is leaving Tutor application - or restarts it
                    If APPMODEL.ApplicationShuttingDown Then
                        APPLOG.WriteLine("Tutor left ")
                    Else
                        APPLOG.WriteLine(Logger.MessageLevel.EXCEPT, " Tutor got leave_classroom event despite system is not shutting down !!")
                    End If
                End If
            Else
                APPLOG.WriteLine("Another Tutor left           Classroom: " & a_pClassRoom.Name & "  " & a_pUser.ToString & " -> No operations")
                'Another tutor has left the classroom or corridor
            End If
        ElseIf a_pUser.Type = STM.Enums.UserType.USER_STUDENT Then
            'Student is leaving class, corridor or working with Tutor
            StudentLeftClassroom(a_pUser, a_pClassRoom)


            ' The corridor link colour is refreshed after the leave is handled, so it reflects the
            ' updated corridor list.
            APPVIEW.UpdateCorridorLinkForeColor()
        End If
    End Sub


    '******************************************************************************************************
    '   STUDENT HAS JOINED ANY CLASSROOM - either the corridor or working classroom
    '   There are 2 events which may be caused by different actions, however both of them has to be
    '   handled by Tutor GUI and controller.
    '   This procedure handles the 2nd event - when simulation/change session/change student name... etc
    '   caused the join-classroom event of the STM, the context changed-event is also fired in case say, of
    '   student takes a (+) process to be done
    '   Otherwise, the context changed-event (joined-event is handled by the 1st event)
    '******************************************************************************************************
    Private Sub StudentJoinedClassroom(ByVal user As STM.Objects.IUser, ByVal a_pClassRoom As STM.Objects.IClassRoom, Optional ByVal bFake As Boolean = False)
        ' Without an STM user, no key can be built for queue, exclusion or lookup, so the join is
        ' dropped.
        If user Is Nothing Then
            APPLOG.WriteLine("-> Student joined classroom but STM-User is Nothing -> Student cannot be identified -> Join discarded.  Classroom: " & a_pClassRoom.Name & "  bFake: " & bFake.ToString)
            Exit Sub
        End If
        If Not bFake Then
            APPLOG.WriteLine()
            APPLOG.WriteLine("-> Student joined classroom  Classroom: " & a_pClassRoom.Name & "  " & user.ToString)
        End If
        ' Only joins to the working classroom wait for sessions; corridor joins go on at once. If
        ' the student is already queued under the same key, AddPostponedStudent returns False and
        ' nothing else runs, so the repeated join is dropped and the queued entry stands for it.
        If a_pClassRoom.Equals(Classroom) And Not m_bSessionsReady Then
            If AddPostponedStudent(user) Then
                APPLOG.WriteLine("Students join is postponed, because STM sessions are not ready yet     " & user.ToString)
                Exit Sub
            End If
        Else
            ' The key here is Domain:WsId, the same form as the corridor list key. The postponed
            ' queue uses WsId:Domain with a trimmed domain. An excluded student's join is used up
            ' by removing the entry, so the next join of that workstation is handled normally.
            If APPMODEL.ExcludedStudents.ContainsKey(user.Domain & ":" & user.WsId) Then
                'Tutor: Student is removed by tutor => no join, jut removal from excluded list
                ' following behaviour treats students excluded from class-layout to be rejoined automatically,
                ' no need to press take student button
                APPMODEL.ExcludedStudents.Remove(user.Domain & ":" & user.WsId)
                Exit Sub
            End If

            Dim sUserId As String = user.WsId.ToString & ":" & user.Domain.Trim

            Dim oUser As clsUser = APPMODEL.Controller.GetStudentByUserInfo(user)

            If oUser Is Nothing Then
                '------------------------------------------------------------------------------------------------
                'Student with provided WS_ID is not created yet -> means that student is with class-layout, 
                'but not accepted or with corridor-connection
                '------------------------------------------------------------------------------------------------
                If a_pClassRoom.Equals(Classroom) Then
                    If Corridor Is Nothing Then
                        ' If the student is already queued, the call returns False and the method
                        ' ends at the common Exit Sub below without any further action.
                        If AddPostponedStudent(user) Then
                            APPLOG.WriteLine("Students join is postponed, because Corridor is not ready yet     " & user.ToString)
                            Exit Sub
                        End If
                    Else
                        APPLOG.WriteLine("Student is not in class layout -> Send command to join to corridor.  Student:  " & user.ToString)

                        'Student is with Corridor connection - set for join to Corridor
                        MySTM.ChangeStudentClassroom(user, Classroom, Corridor)
                        Exit Sub
                    End If
                ElseIf a_pClassRoom.Equals(Corridor) Then
                    APPLOG.WriteLine("Student not identified       -> Adding to corridor list  " & user.ToString)

                    'Tutor does not know about that any student like this. 
                    'However if Classroom property "classroom/selectable" is true then Tutor 
                    'will remember this student and will send him join to classroom in future
                    oUser = New clsUser
                    With oUser
                        .Identified = False

                        APPLOG.WriteLine("- STM user.Domain =          " & user.Domain)
                        .WSDomain = user.Domain

                        APPLOG.WriteLine("- STM user.WsId =            " & user.WsId.ToString)
                        .WSNumber = user.WsId.ToString

                        .STMUser = user

                        ' Without Info, computer, login and MAC stay unset. The student is still
                        ' added to the corridor.
                        If .STMUser.Info Is Nothing Then
                            APPLOG.WriteLine("- STMUser.Info object = Nothing -> Property settings discarded!!!")
                        Else

                            APPLOG.WriteLine("- STM user.Info.DnsName =    " & user.Info.ComputerName)
                            .ComputerName = CType(user.Info.ComputerName, String)

                            APPLOG.WriteLine("- STM user.Info.UserName =   " & user.Info.UserName)
                            .LoginName = CType(user.Info.UserName, String)

                            APPLOG.WriteLine("- STM user.Info.MAC =        " & user.Info.MAC)
                            .MACAddress = user.Info.MAC
                        End If

                        ' A user with no STM parent is connected directly from a workstation. One
                        ' with a parent is reached through a server.
                        If .STMUser.Parent Is Nothing Then
                            .ConnectionType = BrandPridelio.TutorCommon.StudentConnectionType.WORKSTATION
                        Else
                            .ConnectionType = BrandPridelio.TutorCommon.StudentConnectionType.SERVER
                        End If

                    End With

                    CheckVersions(oUser)
                    UnknownUserJoined(oUser)
                End If
                Exit Sub
            Else
                If a_pClassRoom.Equals(Corridor) Then
                    '------------------------------------------------------------------------------------------------
                    ' Tutor recognizes student because they have been together with class-layout. However
                    ' student has left the classroom and joined to corridor, and should be set to STM again 
                    ' because corridor is not persistent at the moment
                    '------------------------------------------------------------------------------------------------
                    If Classroom Is Nothing Then
                        APPLOG.WriteLine("Student is in class layout, but that classroom is not created yet !!!!  Student ID: " & oUser.ID.ToString & "  Name: " & oUser.Name)
                        Exit Sub
                    End If

                    oUser.STMUser = user
                    Dim bAvailable As Boolean
                    Dim oAvailable As Object

                    ' A missing property counts as available. Only an explicit False keeps a known
                    ' student in the corridor.
                    oAvailable = oUser.GetSTMProperty(PN_AVAILABLE)

                    If oAvailable Is Nothing Then
                        APPLOG.WriteLine("Students classroom/selectable-property is NOTHING -> AVAILABLE = True  ID: " & oUser.ID.ToString & "  Name: " & oUser.Name)
                        bAvailable = True
                    Else
                        bAvailable = CBool(oAvailable)
                    End If
                    '------------------------------------------------------------------------------------------------
                    ' AVAILABLE = True
                    '------------------------------------------------------------------------------------------------
                    If bAvailable Then
                        '-----------------------------------------------------------------------------------
                        '   STUDENT IS SET AVAILABLE IN CLASSROOM-STMOBJECT
                        '   ADD HIM TO STUDENT LIST IF NEED
                        '-----------------------------------------------------------------------------------

                        If Not CorridorStudents.ContainsKey(oUser.WS_ID) Then
                            CorridorStudents.Add(oUser.WS_ID, oUser)
                            fCorridor.AddStudentToList(oUser.WS_ID, oUser)
                        End If

                        ' The license client count decides admission. When it refuses, the student
                        ' stays listed in the corridor and nothing is sent to STM.
                        If clsAppController.VerifyClientCount() Then
                            APPLOG.WriteLine("Student is in class layout and marked AVAILABLE for any tutor -> Send command to join to classroom.  ID: " & oUser.ID.ToString & "  Name: " & oUser.Name)

                            ' Ticks of the local time (100 ns units) are stamped before the move
                            ' is requested, so the time covers the whole STM round trip.
                            oUser.JoinRequestTime = DateAndTime.Now.Ticks

                            MySTM.ChangeStudentClassroom(user, Corridor, Classroom)
                            Exit Sub
                        Else
                            APPLOG.WriteLine("Student is in class layout and marked AVAILABLE for any tutor BUT CANNOT BE ACCEPTED,  because currently accepted students count = license client count  ID: " & oUser.ID.ToString & "  Name: " & oUser.Name & "  License client count: " & "Unknown")

                            'Student stays in corridor
                            APPLOG.WriteLine("Student stays in corridor    ID: " & oUser.ID.ToString & "  " & oUser.STMUser.ToString)
                            Exit Sub
                        End If
                    Else
                        '------------------------------------------------------------------------------------------------
                        ' AVAILABLE = False
                        ' student will be joined to corridor
                        '------------------------------------------------------------------------------------------------
                        APPLOG.WriteLine("Student is in class layout, but marked as NOT AVAILABLE  -> Add to corridor.  ID: " & oUser.ID.ToString & "  Name: " & oUser.Name)

                        ' Unlike a student not found at all, a known but unavailable student is
                        ' marked identified. It then goes through the same corridor path as an
                        ' unknown one.
                        oUser.Identified = True

                        oUser.STMUser = user

                        If oUser.STMUser.Parent Is Nothing Then
                            oUser.ConnectionType = BrandPridelio.TutorCommon.StudentConnectionType.WORKSTATION
                        Else
                            oUser.ConnectionType = BrandPridelio.TutorCommon.StudentConnectionType.SERVER
                        End If

                        CheckVersions(oUser)
                        UnknownUserJoined(oUser)

                        Exit Sub
                    End If
                ElseIf a_pClassRoom.Equals(Classroom) Then
                    '------------------------------------------------------------------------------------------------
                    ' Class layout student has changed classroom, he has joined back to classroom
                    '------------------------------------------------------------------------------------------------
                    APPLOG.WriteLine("Student joined and accepted  ID: " & oUser.ID.ToString & "  Name: " & oUser.Name & "  Classroom: " & Classroom.Name)

                    oUser.STMUser = user
                    If oUser.STMUser.Info IsNot Nothing Then oUser.MACAddress = user.Info.MAC

                    If oUser.STMUser.Parent Is Nothing Then
                        oUser.ConnectionType = BrandPridelio.TutorCommon.StudentConnectionType.WORKSTATION
                    Else
                        oUser.ConnectionType = BrandPridelio.TutorCommon.StudentConnectionType.SERVER
                    End If

                    If oUser.STMUser.Info IsNot Nothing Then
                        oUser.ComputerName = user.Info.ComputerName
                        oUser.LoginName = user.Info.UserName
                    End If

                    CheckVersions(oUser)

                    ' Accepted is set and the name is chosen before they are published to STM, so
                    ' other STM clients see the name from the current naming scheme.
                    oUser.Accepted = True
                    oUser.Name = GetStudentNameByStudentNameSelection(oUser)

                    oUser.SetSTMProperty(PN_NAME, oUser.Name, True, True)
                    oUser.SetSTMProperty(PN_CLASSROOM_POS, oUser.ClassroomPos, True, True)
                    Dim sPlayerFileFullName As String = CStr(oUser.GetSTMProperty(PN_PLAYER_FILEINFO))
                    oUser.PlayerFileFullName = sPlayerFileFullName

                    'Tutor joins student(s) to SystemTest session , if we are there
                    If APPMODEL.SystemTestActive Then
                        APPVIEW.SystemTestWindow.StudentJoined(oUser)
                    End If

                    ' The old session is passed as Nothing because the student enters from outside
                    ' any session. UserCount is refreshed from Users only after the change has
                    ' added the student.
                    ChangeStudentSession(oUser, Nothing, oUser.Session)
                    oUser.Session.UserCount = oUser.Session.Users.Count

                    APPMODEL.ClassroomControls.View.UserFollowingStatusChanged()

                    ' Acceptance is reported last, after name, position, session and version
                    ' checks are in place.
                    APPMODEL.Controller.ChangeStudentAcceptStatus(oUser, True)

                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the displayed name by APPMODEL.StudentNameSelection. Every scheme falls back to the
    ''' login name when its own source is empty. Without STM Info the result is always "Unknown".
    ''' </summary>
    Public Shared Function GetStudentNameByStudentNameSelection(ByVal oStud As clsUser) As String
        If oStud.STMUser.Info Is Nothing Then
            APPLOG.WriteLine("Student name cannot be set properly, because users STM-Info-object = nothing !!!   ID: " & oStud.WS_ID)
            Return "Unknown"
        End If
        Select Case APPMODEL.StudentNameSelection
            Case BrandPridelio.TutorCommon.StudentNameSelectionType.StudentNameVisibility
                ' The name request is only sent here. Its answer is not awaited, so this call
                ' returns the name already held, or the login name while none is held.
                Dim oRequestUserNameMsg As New Message
                oRequestUserNameMsg.Type = Message.MessageTypes.RequestUserName
                MySTM.SendRequestMessage(oStud, oRequestUserNameMsg)
                If oStud.Name.Length = 0 Then
                    Return oStud.STMUser.Info.UserName
                Else
                    Return oStud.Name
                End If
            Case BrandPridelio.TutorCommon.StudentNameSelectionType.IPAddress
                Return oStud.STMUser.Info.IP
            Case BrandPridelio.TutorCommon.StudentNameSelectionType.SoundcardID
                Return APPMODEL.Controller.GetStudentNameAddedWithSoundcardNr(oStud)
            Case BrandPridelio.TutorCommon.StudentNameSelectionType.StudentLoginNames
                Return oStud.STMUser.Info.UserName
            Case BrandPridelio.TutorCommon.StudentNameSelectionType.LDAP
                ' An LDAP name is used only when one is held. Otherwise the login name is shown.
                If Not String.IsNullOrEmpty(oStud.LDAPName) Then
                    Return oStud.LDAPName
                Else
                    Return oStud.STMUser.Info.UserName
                End If
            Case BrandPridelio.TutorCommon.StudentNameSelectionType.AnnotationFile
                ' The class file is read only while the student has no name yet. Once a name is
                ' held, it is kept and the file is not read again.
                Dim oSortedList As New SortedList
                Dim sStudentName As String = ""
                If oStud.Name.Length = 0 Then
                    If clsClassFileHandler.GetStudents(APPMODEL.ClassFileName, oSortedList) Then
                        ' Class file entries are matched on WS_ID. A workstation missing from the
                        ' file falls back to the login name.
                        If oSortedList.ContainsKey(oStud.WS_ID) Then
                            sStudentName = CType(oSortedList.Item(oStud.WS_ID), clsUser).Name
                        End If
                    End If
                Else
                    sStudentName = oStud.Name
                End If
                If sStudentName.Length = 0 Then
                    Return oStud.STMUser.Info.UserName
                Else
                    Return sStudentName
                End If
            Case Else
                Return oStud.STMUser.Info.UserName
        End Select
    End Function


    '******************************************************************************************************
    '   STUDENT HAS LEFT CLASSROOMS
    '       causes for this event:
    '       1. student left or corridor - ok to disconnect   (either Tutor, STM or STudent process)
    '       2. student changed classroom (then the JOIN event will follow soon)
    '******************************************************************************************************
    <CLSCompliant(False)> _
    Public Sub StudentLeftClassroom(ByVal user As STM.Objects.IUser, ByVal a_pClassRoom As STM.Objects.IClassRoom)

        APPLOG.WriteLine("-> Student left classroom    Classroom: " & a_pClassRoom.Name & "  " & user.ToString)
        '------------------------------------------------------------------------
        ' CASE  class layout student has left classroom
        '------------------------------------------------------------------------
        If a_pClassRoom.Equals(Classroom) Then
            Dim oUser As clsUser
            oUser = APPMODEL.Controller.GetStudentByWorkstationInfo(user.WsId.ToString, user.Domain, Classroom)
            If oUser Is Nothing Then
                APPLOG.WriteLine(Logger.MessageLevel.EXCEPT, "Student cannot be identified " & user.ToString)
                Exit Sub
            End If

            ' Only students known in UsersList lose their accepted state. A recognised student
            ' missing there is left unchanged.
            If APPMODEL.UsersList.ContainsKey(oUser.ID.ToString) Then APPMODEL.Controller.ChangeStudentAcceptStatus(oUser, False)

            fCorridor.CheckLicenseInfo()
        End If

        '------------------------------------------------------------------------
        ' CORRIDOR student 
        '------------------------------------------------------------------------
        If a_pClassRoom.Equals(Corridor) Then
            Dim sUserId As String = user.Domain & ":" & user.WsId.ToString
            Dim oUser As clsUser

            If CorridorStudents.ContainsKey(sUserId) Then
                CorridorStudents.Remove(sUserId.ToString)
                fCorridor.RemoveStudentFromList(sUserId)
                APPLOG.WriteLine("Student left from corridor   " & user.ToString)
            End If

            ' The student is looked up by its working classroom even though it left the corridor.
            ' This way a class layout student also gets its license state reset here.
            oUser = APPMODEL.Controller.GetStudentByWorkstationInfo(user.WsId.ToString, user.Domain, Classroom)

            If oUser IsNot Nothing Then
                'license status = not known  => 2010-12-30 added to solve the license client count
                oUser.LicenseResult = Result.UNKNOWN

            End If


        End If

    End Sub

    '******************************************************************************************************
    '******************************************************************************************************
    <CLSCompliant(False)> _
    Public Sub JoinClassroomStudents(ByVal oClassRoom As STM.Objects.IClassRoom)
        'If the classroom is specified (not nothing) we investigate 
        'if there are students on the STM classroom - workstation list
        'If any student object is found on the list then we try to recognize that student
        'and if the student is accpted then student is joined 
        'to the tutor (by StudentJoinedClassroom procedure)
        If oClassRoom IsNot Nothing Then
            Dim oClassroomUser As STM.Objects.IUser
            Dim oSLUsers As New SortedList
            Dim lInd As Integer
            Dim lStuds As Integer

            Try
                APPLOG.WriteLine()
                APPLOG.WriteLine("### Looping through STM '" & oClassRoom.Name & "' users list ...")

                ShowWaitMessage(LOCAL.Text("APP_STATUS_SELECTING_STUDS", "Selecting students to class, please wait..."), APPVIEW)

                'Copy students from classroom users to SortedList. This is 
                'important because we disconnect the not selected students from classroom, 
                'and their disconnect will remove them from user list. Thus the classroom user list 
                'will be changed while joining students to the tutor, thus then we can loop through 
                'the changinn originale list
                For lInd = oClassRoom.UserListInterface.Clone.Count - 1 To 0 Step -1
                    oClassroomUser = oClassRoom.UserListInterface.GetUserInterface(lInd)

                    If oClassroomUser IsNot Nothing _
                                AndAlso Not oClassroomUser.Equals(MYWORKSTATION.STMUser) _
                                AndAlso oClassroomUser.Type = STM.Enums.UserType.USER_STUDENT Then
                        lStuds = lStuds + 1
                        oSLUsers.Add(lStuds.ToString, oClassroomUser)
                    End If
                Next
                lStuds = 0
                For lInd = 1 To oSLUsers.Count
                    oClassroomUser = CType(oSLUsers(lInd.ToString), STM.Objects.IUser)
                    If oClassroomUser IsNot Nothing Then
                        lStuds = lStuds + 1
                        APPLOG.WriteLine(lStuds.ToString & ". Student found             " & oClassroomUser.ToString & "  -> Calling 'Student joined classroom' procedure")
                        ' Entries are keyed "1", "2", ... by lookup rather than by position, so
                        ' they are visited in numeric order even though SortedList sorts the keys
                        ' as text. With 12 students the list holds "1", "10", "11", "12", "2",
                        ' ..., but this loop still fetches "1" through "12" in turn.
                        StudentJoinedClassroom(oClassroomUser, oClassRoom, True)
                    End If
                Next

                CloseWaitMessage()
                APPLOG.WriteLine("### Looping through STM '" & oClassRoom.Name & "' users list ENDED ->  Students found : " & lStuds.ToString)
                APPLOG.WriteLine()
            Finally
                oSLUsers.Clear()
            End Try
        End If
    End Sub

    '******************************************************************************************************
    '******************************************************************************************************
    Private Sub JoinPostponedStudents(ByVal oClassRoom As STM.Objects.IClassRoom)
        'This procedure perform the accepting of postponed students
        'The PostponedStudents list is filled by procedure AddPostponeStudent
        'However, not each student who joins the classroom will be posponed, but only those 
        'students who tries to join the classrom dued to tutors Join... button but that time
        '
        'The students are accepted at realclassroom normally not here. This procedure is only
        'activated in special cases, as well as when student joins to corridor when no realclassroom 
        'exists
        Dim lInd As Integer
        Dim oUser As STM.Objects.IUser

        If oClassRoom IsNot Nothing Then

            Try
                ' Exit Sub inside Try still runs Finally, which only clears an already empty
                ' queue.
                If PostponedStudents.Count = 0 Then Exit Sub

                APPLOG.WriteLine()
                APPLOG.WriteLine("### Looping through postponed students list ...")

                lInd = 0
                ' Entries come out in key order, "WsId:Domain" compared as text, not in arrival
                ' order.
                For Each oUser In PostponedStudents.Values
                    If oUser IsNot Nothing Then
                        lInd = lInd + 1
                        APPLOG.WriteLine(lInd.ToString & ". Student found             " & oUser.ToString & "  -> Calling 'Student joined classroom' procedure")
                        StudentJoinedClassroom(oUser, oClassRoom, True)
                    End If
                Next

                APPLOG.WriteLine("### Looping through postponed students list ENDED ->  Students found : " & lInd.ToString)
                APPLOG.WriteLine()
            Finally
                ' The queue is cleared even if a join throws, so a failed pass does not retry the
                ' same students.
                PostponedStudents.Clear()
            End Try
        End If

    End Sub

    Private Function AddPostponedStudent(ByVal user As STM.Objects.IUser) As Boolean
        Dim sUserId As String

        ' A duplicate key returns False and keeps the first IUser stored for that workstation.
        sUserId = user.WsId.ToString & ":" & user.Domain.Trim

        If Not PostponedStudents.ContainsKey(sUserId) Then
            PostponedStudents.Add(sUserId, user)
            AddPostponedStudent = True
        Else
            AddPostponedStudent = False
        End If
    End Function

    Public Sub JoinCurrentUserToClassroomAsTutor()
        'tutor's work only with the corridor and works as student with it
        APPVIEW.AppStatusWrite(LOCAL.Text("INIT_JOINING_IN", "Joining to classroom..."))


        'Joining corridor requires version info only
        Dim oPB As New STM.Objects.PropertyBag
        ' All three parts come from the file version of the running assembly. Major and minor are
        ' sent as integers, and build is sent as a string.
        Dim iVerMaj As Integer = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart
        Dim iVerMin As Integer = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart
        Dim iVerBuild As Integer = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileBuildPart

        oPB.SetProperty(PN_VER_MAJOR, iVerMaj)
        oPB.SetProperty(PN_VER_MINOR, iVerMin)
        oPB.SetProperty(PN_VER_BUILD, iVerBuild.ToString)    '2007-05-023 BUILD CHANGED FROM INTEGER TO STRING !!!!!!!!
        oPB.SetProperty(PN_USER_TYPE, STM.Enums.UserType.USER_TUTOR)

        APPLOG.WriteLine("<- JoinClassroom             " & m_sContext)
        APPLOG.WriteLine("   version/major             " & iVerMaj.ToString)
        APPLOG.WriteLine("   version/minor             " & iVerMin.ToString)
        APPLOG.WriteLine("   version/build             " & iVerBuild.ToString)
        APPLOG.WriteLine("   user_type                 " & STM.Enums.UserType.USER_TUTOR.ToString.ToUpper(CultureInfo.InvariantCulture))

        'JMSD-364 Warning about STM and client version mismatch
        If CheckStatemanagerVersions() = False Then
            ' Answering No disposes this controller and exits without joining. Yes goes on to join
            ' despite the version mismatch.
            If MessageBox.Show(BRAND.THISAPPLICATION_NUMBER & " " &
                               LOCAL.Text("APP_DLG_SW_ERR_1", "Statemanager server and client has different software versions and may not be able to communicate correctly.") & " " &
                               LOCAL.Text("APP_DLG_SW_ERR_2", "This may cause severe malfunctions of the system.") & " " &
                               LOCAL.Text("APP_DLG_SW_ERR_3", "Please update Tutor and Statemanager software components and restart your system.") & vbCrLf & vbCrLf &
                               LOCAL.Text("APP_DLG_SW_ERR_4", "Would you like to continue anyway?"),
                                                                     BRAND.THISAPPLICATION_NAME,
                                                                     MessageBoxButtons.YesNo,
                                                                     MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1,
                                                                     LOCAL.MessageBoxOption) = DialogResult.No Then

                'Driving Tutor application without STM is almost impossible so quit
                Dispose()
                APPMODEL.Controller.ExitApplication(False)
                Exit Sub
            End If
        End If

        ' The request time is stamped just before the join call, so it is set even if the join
        ' fails.
        MYWORKSTATION.JoinRequestTime = DateAndTime.Now.Ticks

        'As tutor always joins the corridor, no further STM communication is needed
        m_STM.CommonOperations.JoinClassRoom(m_sContext, oPB)

    End Sub

    '------------------------------------------------------------
    '       EVENTS FROM STM
    '------------------------------------------------------------

    '******************************************************************************************************
    '******************************************************************************************************
    Private Sub STM_eventClassRoomChanged(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_StateOperation As STM.Enums.StateOperation) Handles m_iSTM.eventClassRoomChanged
        Dim args() As Object
        ' The same handler is queued on the GUI thread with the same arguments and the STM thread
        ' returns at once. The work therefore runs later, in order with other posted events.
        If APPVIEW.InvokeRequired Then
            args = New Object() {a_pClassRoom, a_StateOperation}
            APPVIEW.BeginInvoke(New STM_eventClassRoomChanged_Delegate(AddressOf STM_eventClassRoomChanged), args)
            Exit Sub   'Run it from GUI thread
        End If

        If a_pClassRoom Is Nothing Then
            APPLOG.WriteLine(Logger.MessageLevel.EXCEPT, "-> STM_eventClassRoomChanged but a_pClassRoom is NOTHING ")
            LogException("NullReferenceException", "clsSTMController")
            Exit Sub
        End If

        'Corridor and classroom existence should be confirmed and remembered
        'Students and tutors are handled in the other part of the app
        Select Case a_StateOperation
            Case STM.Enums.StateOperation.CREATE_CLASSROOM
                ' Corridor and Classroom are assigned only on CREATE_CLASSROOM. Until both rooms
                ' are created, joins that need them are postponed or dropped.
                If a_pClassRoom.Name.Equals(BRAND.DEFAULT_CORRIDOR_NAME) Then
                    'Corridor is created -> corridor join is possible
                    Corridor = a_pClassRoom
                End If
                ' This is not ElseIf, so one room matching both names would be both corridor and
                ' classroom.
                If a_pClassRoom.Name.Equals(m_sContext) Then Classroom = a_pClassRoom
            Case STM.Enums.StateOperation.USER_CONNECT
            Case STM.Enums.StateOperation.USER_DISCONNECT
            Case STM.Enums.StateOperation.SET_PROP
            Case STM.Enums.StateOperation.REMOVE_PROP
            Case Else
                ' Ignore all other state operations
        End Select
    End Sub
    '******************************************************************************************************
    ' STM Internalm exception 
    '******************************************************************************************************
    Private Sub STM_eventInternalException(ByVal a_pException As System.Exception) Handles m_iSTM.eventInternalException
        Dim args() As Object
        If APPVIEW.InvokeRequired Then
            args = New Object() {a_pException}
            APPVIEW.BeginInvoke(New STM_eventInternalException_Delegate(AddressOf STM_eventInternalException), args)
            Exit Sub   'Run it from GUI thread
        End If
        APPLOG.WriteLine("-> STM InternalException")
        APPLOG.WriteLine("   EXCEPTION:  " & a_pException.Message)
        APPLOG.WriteLine("   SOURCE:     " & a_pException.Source)
        APPLOG.WriteLine("   STACK:      " & a_pException.StackTrace)
        APPLOG.WriteLine()

        Try
            Dim WaitExc As New Streamer.Exceptions.FileExistsException
            'for file exists wait time, later show an info message
            '2010_04_14 added to solve the new workstation can not start if the file is already existed
            If a_pException.GetType Is WaitExc.GetType Then
                Dim sMsg As String = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & a_pException.Message & ControlChars.NewLine & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & a_pException.Source
                ' The wait message is closed first so the modal dialog is not hidden behind it.
                CloseWaitMessage()
                MessageBox.Show(LOCAL.Text("APP_DLG_INTERNAL_EXCEPTION", "System internal exception occured.") & ControlChars.NewLine & ControlChars.NewLine & sMsg, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            End If

        Catch ExHandling As Exception
            APPLOG.WriteLine("Exception when trying to get type of rised STM-InternalException")
            ' The flag is set before LogException so that handler knows the exception came from
            ' this code path.
            APPMODEL.OwnExceptionHandling = True
            LogException(ExHandling)

        End Try

    End Sub

    Public Function GetBlockedApps(ByVal denied As Boolean) As SortedList
        Dim oList As New SortedList
        Dim sPath As String
        If denied Then
            ' The path is the programs path, the STM separator and then the deny or allow list
            ' name.
            sPath = STM.Names.Workstation.Programs._Path & STM.Names._Separator & CMCCommon.CMCCommonDefs.RROBJ_WKSCTRL_PROP_DENY_APP_LIST
        Else
            sPath = STM.Names.Workstation.Programs._Path & STM.Names._Separator & CMCCommon.CMCCommonDefs.RROBJ_WKSCTRL_PROP_ALLOW_APP_LIST
        End If
        Dim oSL As STM.Objects.IStateList
        oSL = Classroom.StateListInterface.GetStateInterface(sPath)
        If oSL IsNot Nothing Then
            Dim ch As Char = CChar("|")
            Dim sList As String = CStr(oSL.Value)
            ' The stored value is split on "|", names are trimmed, and empty pieces are dropped.
            ' Example: " a.exe|b.exe | " gives the keys "a.exe" and "b.exe". Each key is stored
            ' with itself as the value.
            Dim arrAppList As String() = sList.Split(ch)
            For i As Integer = 0 To arrAppList.Length - 1
                sList = arrAppList(i).Trim
                If (sList.Length > 0) AndAlso Not oList.ContainsKey(sList) Then oList.Add(sList, sList)
            Next
        End If
        Return oList
    End Function

    Public Function GetHandoutFiles() As SortedList
        Dim oList As New SortedList
        Dim sPath As String = STM.Names.Workstation.Handouts._Path

        Dim oSL As STM.Objects.IStateList = Classroom.StateListInterface.GetStateInterface(sPath)
        If oSL IsNot Nothing Then
            For i As Integer = 0 To oSL.Count - 1
                ' Each child's Type is the file key and its Value is the entry. If a Type repeats,
                ' the first child is kept.
                Dim sFile As String = CStr(oSL.GetStateListInterface(i).Type)
                Dim sVal As String = CStr(oSL.GetStateListInterface(i).Value)
                If Not oList.ContainsKey(sFile) Then oList.Add(sFile, sVal)
            Next
        End If

        Return oList
    End Function


#Region " Classroom State Operations "


    Public Function GetClassroomProperty(ByVal sPropertyName As String) As Object
        If Classroom Is Nothing Then Return Nothing
        ' Returns Nothing while the classroom has not been created yet.
        Return CType(Classroom.StateListInterface.GetProperty(sPropertyName), Object)
    End Function
    Public Function ClassroomPropertyExists(ByVal sPropertyPath As String) As Boolean
        ' Nothing converts to False for a Boolean result, so a missing classroom reads as "does
        ' not exist".
        If Classroom Is Nothing Then Return Nothing
        Dim oObj As New Object
        Return CType(Classroom.StateListInterface.GetProperty(sPropertyPath, oObj), Boolean)
    End Function

    Public Function SetClassroomProperty(ByVal sPropertyName As String, ByVal Value As Object) As Boolean
        ' This overload sends with Inherit False and leaves SessionsInherit at the PropertyBag
        ' default.
        Return SetClassroomProperty(sPropertyName, Value, False)
    End Function
    Public Function SetClassroomProperty(ByVal sPropertyName As String, ByVal Value As Object, ByVal bInherit As Boolean) As Boolean
        If Classroom Is Nothing Then Return False
        If sPropertyName Is Nothing Then Return False

        Dim oPB As New STM.Objects.PropertyBag
        oPB.SetProperty(sPropertyName, Value)
        oPB.Inherit = bInherit
        ' bOK keeps the result of the last STM set or remove made through this controller.
        bOK = m_STM.CommonOperations.SetState(Classroom, Classroom, oPB)
        Return bOK
    End Function
    Public Function SetClassroomProperty(ByVal sPropertyName As String, ByVal Value As Object, ByVal bInherit As Boolean, ByVal bSesInherit As Boolean) As Boolean
        If Classroom Is Nothing Then Return False
        If sPropertyName Is Nothing Then Return False

        Dim oPB As New STM.Objects.PropertyBag
        oPB.SetProperty(sPropertyName, Value)
        oPB.Inherit = bInherit
        oPB.SessionsInherit = bSesInherit
        bOK = m_STM.CommonOperations.SetState(Classroom, Classroom, oPB)
        Return bOK
    End Function
    ''' <summary>
    ''' Removal defaults to inheriting to users and sessions, while the set overloads default
    ''' Inherit to False.
    ''' </summary>
    Public Function RemoveClassroomProperty(ByVal sPropertyName As String, Optional ByVal bUserInherit As Boolean = True, Optional ByVal bSessionInherit As Boolean = True) As Boolean
        If Classroom Is Nothing Then Return False
        If sPropertyName Is Nothing Then Return False

        Dim oPB As New STM.Objects.PropertyBag
        ' The name is sent with a Nothing value. The remove operation identifies the property by
        ' its name.
        oPB.SetProperty(sPropertyName, Nothing)
        oPB.Inherit = bUserInherit
        oPB.SessionsInherit = bSessionInherit
        bOK = MySTM.Statemanager.CommonOperations.RemoveState(Classroom, Classroom, oPB)
        Return bOK
    End Function

    Public Function SetProperty(ByVal iItem As STM.Objects.IItem, ByVal sPropertyName As String, ByVal Value As Object, ByVal bInherit As Boolean, ByVal bSesInherit As Boolean) As Boolean

        If Me.Classroom Is Nothing Then Return False
        If sPropertyName Is Nothing Then Return False

        Dim oPB As New STM.Objects.PropertyBag
        oPB.SetProperty(sPropertyName, Value)
        oPB.Inherit = bInherit
        oPB.SessionsInherit = bSesInherit
        ' The classroom is the owner of the state, and iItem is the object that carries the
        ' property.
        bOK = m_STM.CommonOperations.SetState(Me.Classroom, iItem, oPB)
        Return bOK

    End Function

    Public Function RemoveProperty(ByVal iItem As STM.Objects.IItem, ByVal sPropertyName As String) As Boolean

        If Me.Classroom Is Nothing Then Return False
        If sPropertyName Is Nothing Then Return False

        Dim oPB As New STM.Objects.PropertyBag
        oPB.SetProperty(sPropertyName, Nothing)
        ' Removal always inherits to users and sessions. There is no overload to limit it.
        oPB.Inherit = True
        oPB.SessionsInherit = True
        bOK = MySTM.Statemanager.CommonOperations.RemoveState(Me.Classroom, iItem, oPB)
        Return bOK

    End Function
#End Region

#Region " Session State Operations "
    Public Function SetSessionProperty(ByVal oSes As clsSession, ByVal sPropertyName As String, ByVal Value As Object) As Boolean
        Return SetSessionProperty(oSes, sPropertyName, Value, False)
    End Function
    Public Function SetSessionProperty(ByVal oSes As clsSession, ByVal sPropertyName As String, ByVal Value As Object, ByVal bInherit As Boolean) As Boolean
        If Classroom Is Nothing Then Return False
        If sPropertyName Is Nothing Then Return False

        Dim oPB As New STM.Objects.PropertyBag
        oPB.SetProperty(sPropertyName, Value)
        oPB.Inherit = bInherit
        ' The classroom owns the state, and the item is the STM object of the session. Session
        ' properties fail with False until the classroom exists.
        bOK = m_STM.CommonOperations.SetState(Me.Classroom, CType(oSes.STMSession, STM.Objects.IItem), oPB)
        Return bOK
    End Function
    Public Function RemoveSessionProperty(ByVal oSes As clsSession, ByVal sPropertyName As String) As Boolean
        If Classroom Is Nothing Then Return False
        If sPropertyName Is Nothing Then Return False

        Dim oPB As New STM.Objects.PropertyBag
        oPB.SetProperty(sPropertyName, Nothing)
        ' Session removal always inherits, matching RemoveProperty.
        oPB.Inherit = True
        bOK = MySTM.Statemanager.CommonOperations.RemoveState(Me.Classroom, CType(oSes.STMSession, STM.Objects.IItem), oPB)
        Return bOK
    End Function
#End Region

    Public Function GetCollectUserLimit() As Integer
        Return m_iCollectSimuCount
    End Function

    Private Sub m_iFileOp_eventFolderShare(ByVal share As STM.Events.FolderShareEventArgs) Handles m_iFileOp.eventFolderShare


    End Sub

End Class
