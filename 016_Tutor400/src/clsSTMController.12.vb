Imports System.ComponentModel
Imports Logger

''' <summary>
''' The controller's handlers of the state manager's server version, session, audio level, mixer,
''' player annotation, screen, workstation and session object events, of the screen view's
''' closing and of the model's module information. Each one coming off the user interface thread
''' runs again on it, as the other handlers do.
''' </summary>
Partial Public Class clsSTMController

    ''' <summary>
    ''' A class session that the tutor asked for has been created in the classroom: the tutor
    ''' joins it. A group session gets its state manager session.
    ''' </summary>
    Private Sub STM_eventClassRoomSessionChanged(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_StateOperation As STM.Enums.StateOperation) Handles m_iSTM.eventClassRoomSessionChanged
        If APPMODEL.ApplicationShuttingDown Then Return
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New STM_eventClassRoomSessionChanged_Delegate(AddressOf STM_eventClassRoomSessionChanged), New Object() {a_pClassRoom, a_pSession, a_StateOperation})
            Return
        End If
        If a_pClassRoom Is Nothing OrElse a_pSession Is Nothing OrElse Not a_pClassRoom.Equals(Classroom) Then Return

        APPLOG.WriteLine("-> ClassRoomSessionChanged   ID: " & a_pSession.SessionId & "  " & a_StateOperation.ToString)
        Dim sId As String = a_pSession.SessionId.ToString
        Select Case a_StateOperation
            Case STM.Enums.StateOperation.state_CREATED
                If APPMODEL.Sessions.ContainsKey(sId) Then
                    m_STM.CommonOperations.AddUserToSession(Classroom, a_pSession, MYWORKSTATION.STMUser)
                ElseIf APPMODEL.Groups.ContainsKey(sId) Then
                    ' The group's members join its session; a group removed before its session
                    ' was created has its session removed now.
                    Dim oGroup As clsGroup = CType(APPMODEL.Groups.Item(sId), clsGroup)
                    oGroup.STMSession = a_pSession
                    If oGroup.DeleteWhenCreated Then
                        RemoveSession(a_pSession)
                    Else
                        For Each oUser As clsUser In oGroup.Users.Values
                            AddStudentToGroupSession(oUser, oGroup)
                        Next
                    End If
                Else
                    APPMODEL.RaiseSTSSessionChanged(a_pSession, a_StateOperation)
                End If
            Case STM.Enums.StateOperation.state_DELETED
                If APPMODEL.Sessions.ContainsKey(sId) Then
                    CType(APPMODEL.Sessions.Item(sId), clsSession).STMSession = Nothing
                    m_bSessionsReady = False
                    APPMODEL.AreSessionsAvailable = False
                ElseIf Not APPMODEL.Groups.ContainsKey(sId) Then
                    APPMODEL.RaiseSTSSessionChanged(a_pSession, a_StateOperation)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' When the tutor has joined a class session, the session is bound to it; once every session
    ''' is bound, the students who joined meanwhile are let in.
    ''' </summary>
    Private Sub STM_eventSessionUserChanged(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_pUser As STM.Objects.IUser, ByVal a_StateOperation As STM.Enums.StateOperation) Handles m_iSTM.eventSessionUserChanged
        If APPMODEL.ApplicationShuttingDown Then Return
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New STM_eventSessionUserChanged_Delegate(AddressOf STM_eventSessionUserChanged), New Object() {a_pClassRoom, a_pSession, a_pUser, a_StateOperation})
            Return
        End If
        If a_pClassRoom Is Nothing OrElse a_pSession Is Nothing OrElse a_pUser Is Nothing Then Return
        If Not a_pClassRoom.Equals(Classroom) OrElse Not a_pUser.Equals(MYWORKSTATION.STMUser) Then Return

        Dim sId As String = a_pSession.SessionId.ToString
        If Not APPMODEL.Sessions.ContainsKey(sId) Then Return
        Dim oSes As clsSession = CType(APPMODEL.Sessions.Item(sId), clsSession)

        If a_StateOperation = STM.Enums.StateOperation.state_JOINED Then
            APPLOG.WriteLine("-> Tutor joined session      ID: " & sId & "  Label: " & oSes.Label)
            oSes.STMSession = a_pSession
            If Not m_bSessionsReady Then
                For Each o As clsSession In APPMODEL.Sessions.Values
                    If o.STMSession Is Nothing Then Return
                Next
                m_bSessionsReady = True
                APPLOG.WriteLine("Sessions ready")
                APPMODEL.AreSessionsAvailable = True
                JoinPostponedStudents(Classroom)
            End If
        ElseIf a_StateOperation = STM.Enums.StateOperation.state_LEFT Then
            APPLOG.WriteLine("-> Tutor left session        ID: " & sId)
        End If
    End Sub

    Private Sub Audio_eventAudioLevel(ByVal a_iMicLevel As Integer, ByVal a_iSpeakerLevel As Integer) Handles m_iAudio.eventAudioLevel
        If APPMODEL.ApplicationShuttingDown Then Return
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New Audio_eventAudioLevel_Delegate(AddressOf Audio_eventAudioLevel), New Object() {a_iMicLevel, a_iSpeakerLevel})
            Return
        End If
        If APPMODEL.ClassroomControls IsNot Nothing AndAlso APPMODEL.ClassroomControls.View IsNot Nothing Then
            APPMODEL.ClassroomControls.View.AudioLevelChanged(a_iMicLevel, a_iSpeakerLevel)
        End If
    End Sub

    ''' <summary>
    ''' The mixer reports the tutor's new output volume; the volume slider follows it.
    ''' </summary>
    Private Sub Mixer_eventMixerVolumeChanged(ByVal sender As Object, ByVal arg As Object) Handles m_iMixer.eventMixerVolumeChanged
        If APPMODEL.ApplicationShuttingDown Then Return
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New Mixer_eventMixerVolumeChanged_Delegate(AddressOf Mixer_eventMixerVolumeChanged), New Object() {sender, arg})
            Return
        End If
        APPLOG.WriteLine("-> MixerVolumeChanged        " & If(arg Is Nothing, "", arg.ToString))
        If APPMODEL.ClassroomControls IsNot Nothing AndAlso APPMODEL.ClassroomControls.View IsNot Nothing Then
            APPMODEL.ClassroomControls.View.MixerVolumeChanged(arg)
        End If
    End Sub

    ''' <summary>
    ''' An annotation of the tutor's media that comes with a window of its own is shown and hidden
    ''' over the main window as the player asks.
    ''' </summary>
    Private Sub Player_eventPlayerAnnotationCallback(ByVal a_Type As NCommon.TAnnotationCallType, ByRef a_Annotation As NCommon.IPlayerAnnotation) Handles m_iPlayer.eventPlayerAnnotationCallback
        If APPMODEL.ApplicationShuttingDown Then Return
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New Player_eventPlayerAnnotationCallback_Delegate(AddressOf Player_eventPlayerAnnotationCallback), New Object() {a_Type, a_Annotation})
            Return
        End If
        Dim oAnnotation As NCommon.IAnnotationWithForms = TryCast(a_Annotation, NCommon.IAnnotationWithForms)
        If oAnnotation Is Nothing OrElse oAnnotation.iForm Is Nothing Then Return
        Select Case a_Type
            Case NCommon.TAnnotationCallType.EVideoFrameShow
                oAnnotation.iForm.Owner = APPVIEW
                oAnnotation.iForm.Show()
            Case NCommon.TAnnotationCallType.EVideoFrameHide
                oAnnotation.iForm.Hide()
        End Select
    End Sub

    ''' <summary>
    ''' The student's screen size is known; the monitor window shows it.
    ''' </summary>
    Private Sub Screen_eventRemoteControlScreenSize(ByVal a_pTo As STM.Objects.IUser, ByVal a_iWidth As Integer, ByVal a_iHeight As Integer) Handles m_iScreen.eventRemoteControlScreenSize
        If APPMODEL.ApplicationShuttingDown Then Return
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New Screen_eventRemoteControlScreenSize_Delegate(AddressOf Screen_eventRemoteControlScreenSize), New Object() {a_pTo, a_iWidth, a_iHeight})
            Return
        End If
        If a_pTo Is Nothing Then Return
        APPLOG.WriteLine("-> RemoteControlScreenSize   " & a_pTo.ToString & "  " & a_iWidth.ToString & "x" & a_iHeight.ToString)
        Dim oUser As clsUser = APPMODEL.Controller.GetStudentByWorkstationInfo(a_pTo.WsId.ToString, a_pTo.Domain, Classroom)
        If oUser IsNot Nothing Then APPMODEL.Controller.UserScreenSizeInfo(oUser)
    End Sub

    ''' <summary>
    ''' The student no longer sends thumbnails, so its icon leaves the thumbnail view.
    ''' </summary>
    Private Sub Screen_eventThumbnailReceiveStop(ByVal a_pFrom As STM.Objects.IUser) Handles m_iScreen.eventThumbnailReceiveStop
        If APPMODEL.ApplicationShuttingDown Then Return
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New Screen_eventThumbnailReceiveStop_Delegate(AddressOf Screen_eventThumbnailReceiveStop), New Object() {a_pFrom})
            Return
        End If
        If a_pFrom Is Nothing Then Return
        APPLOG.WriteLine("-> ThumbnailReceiveStop      " & a_pFrom.ToString)
        Dim oUser As clsUser = APPMODEL.Controller.GetStudentByWorkstationInfo(a_pFrom.WsId.ToString, a_pFrom.Domain, Classroom)
        If oUser IsNot Nothing AndAlso oUser.ThumbNailView Then oUser.ThumbNailView = False
    End Sub

    ''' <summary>
    ''' A student's open applications, asked by the block applications window, go to it.
    ''' </summary>
    Private Sub WorkStation_eventApplicationListReceived(ByVal a_pFrom As STM.Objects.IUser, ByVal a_pList As CMCCommon.CMCApplicationList) Handles m_iWorkStation.eventApplicationListReceived
        If APPMODEL.ApplicationShuttingDown Then Return
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New WorkStation_eventApplicationListReceived_Delegate(AddressOf WorkStation_eventApplicationListReceived), New Object() {a_pFrom, a_pList})
            Return
        End If
        If a_pList Is Nothing Then Return
        APPLOG.WriteLine("-> ApplicationListReceived   " & If(a_pFrom Is Nothing, "", a_pFrom.ToString) & "  Count: " & a_pList.Count.ToString)
        If APPMODEL.Controller.BlockAppView IsNot Nothing Then APPMODEL.Controller.BlockAppView.ApplicationInfoReceived(a_pList)
    End Sub

    ''' <summary>
    ''' An object a student sent to its session: a chat message goes to the chat window.
    ''' </summary>
    Private Sub Common_eventSessionObjectReceived(ByVal a_pFrom As STM.Objects.IUser, ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_pObject As Object) Handles m_iCommon.eventSessionObjectReceived
        If APPMODEL.ApplicationShuttingDown Then Return
        If APPVIEW.InvokeRequired Then
            APPVIEW.BeginInvoke(New Common_eventSessionObjectReceived_Delegate(AddressOf Common_eventSessionObjectReceived), New Object() {a_pFrom, a_pClassRoom, a_pSession, a_pObject})
            Return
        End If
        If a_pFrom Is Nothing OrElse a_pObject Is Nothing Then Return
        If a_pFrom.Equals(MYWORKSTATION.STMUser) Then Return
        APPLOG.WriteLine("-> SessionObjectReceived from " & a_pFrom.ToString)
        Dim oUser As clsUser = APPMODEL.Controller.GetStudentByWorkstationInfo(a_pFrom.WsId.ToString, a_pFrom.Domain, Classroom)
        If oUser Is Nothing Then
            APPLOG.WriteLine(MessageLevel.Cruical, "Unidentified student !!!  ->  Object discarded      " & a_pFrom.ToString)
            Return
        End If
        If TypeOf a_pObject Is GUIMessages.ChatMessage Then
            APPMODEL.Controller.ChatMessageReceived(oUser, CType(a_pObject, GUIMessages.ChatMessage))
        End If
    End Sub

    ''' <summary>
    ''' Closing the window of a student's screen ends the monitoring of that student.
    ''' </summary>
    Private Sub fScreenView_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles fScreenView.Closing
        If APPMODEL.ApplicationShuttingDown Then Return
        ' The view stays for the next student; ending the monitoring hides it.
        e.Cancel = True
        If APPMODEL.MonitoredStudent IsNot Nothing Then APPMODEL.MonitoredStudent = Nothing
    End Sub

    ''' <summary>
    ''' The licensed modules changed: the classroom is told the new module information.
    ''' </summary>
    Private Sub m_oModel_ModuleInfoChanged() Handles m_oModel.ModuleInfoChanged
        If Classroom IsNot Nothing Then SetClassroomProperty(PN_MODULEINFO, APPMODEL.ModuleInfo)
    End Sub

End Class
