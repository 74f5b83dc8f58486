' Reacts to state changes pushed by the classroom server and runs the license handshake for the
' tutor side of the controller. The two property-change handlers move onto the UI thread first.
' They then route whiteboard, stream, handout and external-app changes to the classroom, activity
' and homework views. Licensing starts in RequestBasicLicense: with no product ID it asks for the
' list of licenses, otherwise it maps the product ID to a SWID and requests that license, arming
' tmrLicenseTimeOut each time. License_eventLicense receives every reply, stops the timer, and
' either picks a product (possibly through the selection dialog) and calls RequestBasicLicense
' again, or applies the granted license's feature flags; the timer's Tick lets the user retry or
' quit. UpdateContentKeyList separately builds pipe-joined content key strings for the classroom
' and the local player.
Option Strict On

Imports STMCommon
Imports STM.Names

Imports CMCCommon.DeviceCommon
Imports System.Security.Cryptography
Imports CMCCommon
Imports System.Management
Imports Pridelio.GV.Logging
Imports Pridelio.Licensing
Imports CMCCommon.VoiceNetCommon
Imports System.IO
Imports VoiceNet.Common
Imports VoiceNet.Interfaces
Imports System.Threading

Partial Public Class clsSTMController
  Implements IDisposable


#Region "Public methods----------------------------------------------------------------------------------------------"

  ''' <summary>
  ''' Handles changes of  properties and percode commands on classrooms
  ''' </summary>
  ''' <param name="a_pClassRoom"></param>
  ''' <param name="a_strName"></param>
  ''' <param name="a_pValue"></param>
  ''' <param name="a_StateOperation"></param>
  ''' <remarks></remarks>
  Private Sub ClassroomPropertyChanged(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
    ' Events that arrive during shutdown are dropped, both on the first call and when a call
    ' queued by BeginInvoke later runs on the UI thread.
    If APPMODEL.ApplicationShuttingDown Then
      Return
    End If

    ' The event can be raised off the UI thread; BeginInvoke queues the same call with the same
    ' four arguments on the UI thread and returns at once, and the queued call passes this check
    ' and does the work.
    If APPVIEW.InvokeRequired Then
      APPVIEW.BeginInvoke(New ClassroomPropertyChanged_Delegate(AddressOf ClassroomPropertyChanged), New Object() {a_pClassRoom, a_strName, a_pValue, a_StateOperation})
      Return
    End If

    ' ----------------------------------------------

    Select Case a_strName

      ' Start and stop both refresh the whiteboard view and only the log line differs, so any
      ' operation other than Start is logged as stopped.
      Case Whiteboard._Path
        If a_StateOperation = STM.Enums.StateOperation.Start Then
          APPLOG.WriteLine("-> All WhiteBoard   STARTED")
          APPMODEL.ClassroomControls.View.WhiteboardChanged()
        Else
          APPLOG.WriteLine("-> All WhiteBoard   STOPPED")
          APPMODEL.ClassroomControls.View.WhiteboardChanged()
        End If

      ' A classroom-wide stream change always refreshes the stream view first; the active
      ' session's activity view, when it exists, gets True for Start and False for any other
      ' operation.
      Case STM.Names.Streamer._Path
        APPMODEL.ClassroomControls.View.StreamChanged()
        If a_StateOperation = STM.Enums.StateOperation.Start Then
          APPLOG.WriteLine("-> Stream to classroom       STARTED")

          If APPMODEL.ActiveSession.Controller.ActivityView IsNot Nothing Then
            APPMODEL.ActiveSession.Controller.ActivityView.VideoStreamStarted(APPMODEL.ActiveSession, True)
          End If

          APPVIEW.AppStatusWrite(LOCAL.Text("CROOM_STATUS_STREAM_STARTED", "Video stream started"), True)
        Else
          APPLOG.WriteLine("-> Stream to classroom       STOPPED")
          If APPMODEL.ActiveSession.Controller.ActivityView IsNot Nothing Then
            APPMODEL.ActiveSession.Controller.ActivityView.VideoStreamStarted(APPMODEL.ActiveSession, False)
          End If
          APPVIEW.AppStatusWrite(LOCAL.Text("CROOM_STATUS_STREAM_STOPPED", "Video stream stopped"), True)
        End If

      Case Screen.Receive._Path

    End Select

    ' ----------------------------------------------
    If a_strName.StartsWith(Workstation.Handouts._Path) Then
      ' Handout names are matched by prefix, so every name under the handouts path reaches here
      ' whatever the Select above did; only Set and Delete are logged, but the homework view is
      ' refreshed for any operation.
      If a_StateOperation = STM.Enums.StateOperation.Set Then
        APPLOG.WriteLine("-> Handout all         SET   File: " & CStr(a_pValue.Value))
      End If

      If a_StateOperation = STM.Enums.StateOperation.Delete Then
        APPLOG.WriteLine("-> Handout all     DELETED   File: " & CStr(a_pValue.Value))
      End If
      
      If APPMODEL.Controller.HomeWorkView IsNot Nothing Then
        APPMODEL.Controller.HomeWorkView.HandOutFilesChanged(Classroom)
      End If
    End If


    ' ----------------------------------------------

    If a_strName.StartsWith(ExternalApp._Path) Then
      ' External apps are matched by prefix too, and the full name is passed on so the view can
      ' tell apps apart; Nothing as the session marks a classroom-wide change, and every operation
      ' other than Start counts as stopped.
      If a_StateOperation = STM.Enums.StateOperation.Start Then
        APPLOG.WriteLine("-> All ExternalApp STARTED   ExtApp: " & a_strName)
        APPMODEL.ClassroomControls.View.ExternalAppChanged(Nothing, a_strName, True)
      Else
        APPLOG.WriteLine("-> All ExternalApp STOPPED   ExtApp: " & a_strName)
        APPMODEL.ClassroomControls.View.ExternalAppChanged(Nothing, a_strName, False)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Handles changes of  properties and percode commands on sessions
  ''' </summary>
  ''' <param name="a_pClassRoom"></param>
  ''' <param name="a_pSession"></param>
  ''' <param name="a_strName"></param>
  ''' <param name="a_pValue"></param>
  ''' <param name="a_StateOperation"></param>
  ''' <remarks></remarks>
  Private Sub SessionPropertyChanged(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
    If APPMODEL.ApplicationShuttingDown Then
      Return
    End If

    ' Same UI-thread marshalling as the classroom handler, with the session added to the queued
    ' arguments.
    If APPVIEW.InvokeRequired Then
      APPVIEW.BeginInvoke(New SessionPropertyChanged_Delegate(AddressOf SessionPropertyChanged), New Object() {a_pClassRoom, a_pSession, a_strName, a_pValue, a_StateOperation})
      Return
    End If

    ' ----------------------------------------------

    Dim sess As clsSession

    ' Sessions are keyed by the session ID as a string; a change for an ID not in
    ' APPMODEL.Sessions is logged as a warning and ignored, so sess is always set below.
    If Not APPMODEL.Sessions.ContainsKey(a_pSession.SessionId.ToString) Then
      APPLOG.WriteLine(Logger.MessageLevel.Warning, "-> SessionPropertyChanged    Unknown session: " & a_pSession.SessionId.ToString)
      Return
    End If

    sess = APPMODEL.Sessions(a_pSession.SessionId.ToString)

    Select Case a_strName
      Case Screen.Receive._Path
        If a_StateOperation = STM.Enums.StateOperation.Delete Then
        End If

      ' The lock value is read from the state list as an Integer and passed to the session's
      ' activity view, only on Set.
      Case PN_PLAYER_LOCKED


        If a_StateOperation = STM.Enums.StateOperation.Set Then
          If sess.Controller.ActivityView IsNot Nothing Then
            sess.Controller.ActivityView.PlayerLock_Changed(CType(a_pValue.Value, Integer))
          End If
        End If

      Case STM.Names.Streamer._Path

        ' Session stream changes touch the views only when this session is the active one; for any
        ' other session the change is ignored here.
        If APPMODEL.ActiveSession Is sess Then

          APPMODEL.ClassroomControls.View.StreamChanged()

          If a_StateOperation = STM.Enums.StateOperation.Start Then
            APPLOG.WriteLine("-> Stream to session         STARTED  SessionID: " & sess.ID.ToString)
            If sess.Controller.ActivityView IsNot Nothing Then
              sess.Controller.ActivityView.VideoStreamStarted(sess, True)
            End If
            APPVIEW.AppStatusWrite(LOCAL.Text("CROOM_STATUS_STREAM_STARTED", "Video stream started"), True)
          Else
            APPLOG.WriteLine("-> Stream to session         STOPPED  SessionID: " & sess.ID.ToString)

            If sess.Controller.ActivityView IsNot Nothing Then
              sess.Controller.ActivityView.VideoStreamStarted(sess, False)
            End If
            APPVIEW.AppStatusWrite(LOCAL.Text("CROOM_STATUS_STREAM_STOPPED", "Video stream stopped"), True)

          End If
        End If

      ' Unlike the stream case, whiteboard changes refresh the view for any known session, not
      ' only the active one.
      Case Whiteboard._Path
        If a_StateOperation = STM.Enums.StateOperation.Start Then
          APPLOG.WriteLine("-> Ses WhiteBoard   STARTED  ID: " & sess.ID.ToString)
          APPMODEL.ClassroomControls.View.WhiteboardChanged()
        Else
          APPLOG.WriteLine("-> Ses WhiteBoard   STOPPED  ID: " & sess.ID.ToString)
          APPMODEL.ClassroomControls.View.WhiteboardChanged()
        End If

    End Select

    ' ----------------------------------------------
    If a_strName.StartsWith(Workstation.Handouts._Path) Then
      ' Same prefix match as the classroom handler, but the homework view is told which session's
      ' handouts changed.
      If a_StateOperation = STM.Enums.StateOperation.Set Then
        APPLOG.WriteLine("-> Handout session     SET   ID: " & sess.ID.ToString & "  File: " & CStr(a_pValue.Value))
      End If

      If a_StateOperation = STM.Enums.StateOperation.Delete Then
        APPLOG.WriteLine("-> Handout session DELETED   ID: " & sess.ID.ToString & "  File: " & CStr(a_pValue.Value))
      End If
      
      If APPMODEL.Controller.HomeWorkView IsNot Nothing Then
        APPMODEL.Controller.HomeWorkView.HandOutFilesChanged(sess)
      End If
    End If

    ' ----------------------------------------------
    If a_strName.StartsWith(ExternalApp._Path) Then
      ' Here the session is passed to the view, so it can tell a session's app from a
      ' classroom-wide one.
      If a_StateOperation = STM.Enums.StateOperation.Start Then
        APPLOG.WriteLine("-> Ses ExternalApp STARTED   ID: " & sess.ID.ToString & "  ExtApp: " & a_strName)
        APPMODEL.ClassroomControls.View.ExternalAppChanged(sess, a_strName, True)
      Else
        APPLOG.WriteLine("-> Ses ExternalApp STOPPED   ID: " & sess.ID.ToString & "  ExtApp: " & a_strName)
        APPMODEL.ClassroomControls.View.ExternalAppChanged(sess, a_strName, False)
      End If
    End If

  End Sub

#End Region

#Region "Friend Methods ---------------------------------------------------------------------------------"

  ''' <summary>
  ''' Saves the classroom content keys and sets the keys into the classroom.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub UpdateContentKeyList()
    ' Licenses are fetched once for all three content codes. The classroom key list is then
    ' filtered to the classroom and both-codes subset, while the local player gets keys for all
    ' three codes.
    Dim filterArr(2) As String
    filterArr(0) = ProductCodes.CONTENT_CLASSROOM
    filterArr(1) = ProductCodes.CONTENT_BOTH
    filterArr(2) = ProductCodes.CONTENT_TUTOR
    Dim licenses As Pridelio.Licensing.License() = DRM.LicenseHelper.GetLicenses(filterArr)
    Dim classroomfilterArr(1) As String
    classroomfilterArr(0) = ProductCodes.CONTENT_CLASSROOM
    classroomfilterArr(1) = ProductCodes.CONTENT_BOTH
    Dim keys As String() = DRM.LicenseHelper.GetContentKeys(licenses, classroomfilterArr)
    SetContentKeysClassroom(keys)

    keys = DRM.LicenseHelper.GetContentKeys(licenses, filterArr)
    SetContentKeysLocal(keys)


    ' The notice is queued when any fetched license has unbound tokens; it runs after both key
    ' lists are set.
    If DRM.LicenseHelper.IsUnboundTokensPresent(licenses) Then
      APPVIEW.AddToNotifyList(LOCAL.Text("ACTIVATIONTOOL_TOOLTIP_BIND", "Unbound tokens were found. Please, bind unbound tokens to an user account by clicking here."))
    End If
  End Sub

  ''' <summary>
  ''' Save the content keys for clients to use in the classroom instance.
  ''' </summary>
  ''' <param name="keys">An array of keys.</param>
  ''' <remarks></remarks>
  Private Sub SetContentKeysClassroom(keys As String())
    ' Keys are joined with a trailing pipe, so A and B become "A|B|". An empty array gives an
    ' empty string that is still set on the classroom; only a Nothing array clears the field and
    ' removes the Pictures/Data property.
    If keys IsNot Nothing Then
      Dim contentKeys As String = ""
      For Each key As String In keys
        contentKeys &= key & "|"
      Next
      m_strContentKeysClassroom = contentKeys
      SetClassroomProperty("Pictures/Data", contentKeys)
    Else
      m_strContentKeysClassroom = Nothing
      RemoveClassroomProperty("Pictures/Data", True, True)
    End If
  End Sub

  ''' <summary>
  ''' Save the content keys for teacher side player to use in the classroom instance.
  ''' </summary>
  ''' <param name="keys">An array of keys.</param>
  ''' <remarks></remarks>
  Private Sub SetContentKeysLocal(keys As String())
    ' Same pipe-joined format as the classroom keys, but kept only in the field for the
    ' teacher-side player; nothing is sent to the classroom.
    If keys IsNot Nothing Then
      Dim contentKeys As String = ""
      For Each key As String In keys
        contentKeys &= key & "|"
      Next
      m_strContentKeysLocal = contentKeys
    Else
      m_strContentKeysLocal = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Query available license count
  ''' </summary>
  ''' <remarks>It's first needed to populate the list of available licenses</remarks>
  Public Sub RequestLicenseCount()
    ' Parsed as (CommonOperations Is Nothing) = False, so the query is sent only when the
    ' operations object exists. The reply comes back to License_eventLicense as ListAvailableSeats
    ' and updates the corridor counts.
    If m_STM.CommonOperations Is Nothing = False Then
      m_STM.CommonOperations.QueryLicenseCount(m_sRequestedSWID)
    End If
  End Sub

  ''' <summary>
  ''' Asks the license for basic module
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub RequestBasicLicense()
    ' No base license specified in config file. We need to get the list of licences.
    If APPMODEL.License.ProductID = 0 Then
      ' With no product ID, the list of licenses is requested instead. The ListAvailableSwids
      ' reply sets ProductID and calls this method again, which then takes the path below.
      APPLOG.WriteLine("<- Asking available licenses")
      m_STM.CommonOperations.LicensesInDB()
      ' The timer fires tmrLicenseTimeOut_Tick if no reply arrives; License_eventLicense disables
      ' it as its first step.
      tmrLicenseTimeOut.Enabled = True
      Return
    End If
    APPVIEW.AppStatusWrite(LOCAL.Text("APP_STATUS_QUERYING_LIC", "Querying license..."))

    ' Base license obtained from config file. Checking it from server.
    Select Case APPMODEL.License.ProductID
      ' Product IDs 90 and 98 request the same SWID. Each case sets the text used in the log, the
      ' ModuleInfo value and the SWID; an ID not listed here leaves all three as they were before
      ' the call.
      Case 90, 98
        m_sRequestedBasicLicenseText = "Study 500 - Tutor"
        APPMODEL.ModuleInfo = 75
        m_sRequestedSWID = CMCCommon.ProductCodes.STUDY_500

      Case 91
        m_sRequestedBasicLicenseText = "Study 700 - Tutor"
        ' Only IDs 91 and 92 set the advanced language flag; nothing in this method clears it.
        APPMODEL.AdvancedLanguageModuleEnabled = True
        APPMODEL.ModuleInfo = 79
        m_sRequestedSWID = CMCCommon.ProductCodes.STUDY_700

      Case 96
        m_sRequestedBasicLicenseText = "Study Primary - Tutor"
        APPMODEL.ModuleInfo = 1095
        m_sRequestedSWID = CMCCommon.ProductCodes.STUDY_PRIMARY

      Case 92
        m_sRequestedBasicLicenseText = "Study 1200 - Tutor"
        APPMODEL.AdvancedLanguageModuleEnabled = True
        APPMODEL.ModuleInfo = 79
        m_sRequestedSWID = CMCCommon.ProductCodes.STUDY_1200

      Case 97
        m_sRequestedBasicLicenseText = "Powered by Pridelio Study"
        APPMODEL.ModuleInfo = 75
        m_sRequestedSWID = CMCCommon.ProductCodes.BELLAVEX_VOICENET
    End Select


    APPLOG.WriteLine()
    APPLOG.WriteLine("Starting application         ProductID: " & APPMODEL.License.ProductID.ToString & _
                     "  Application: " & m_sRequestedBasicLicenseText & "  SelectTutorAtStartUp: " & _
                     APPMODEL.SelectTutorAtStartup.ToString.ToUpperInvariant)
    APPLOG.WriteLine("<- Requesting license        SWID: " & m_sRequestedSWID)
    ' The answer arrives in License_eventLicense as a GetLicense reply.
    m_STM.CommonOperations.GetLicense(m_sRequestedSWID)
    tmrLicenseTimeOut.Enabled = True

  End Sub

  Private Function IsStudyServerRunning() As Boolean

    ' Detection is by process name only: either the server process or its test host counts as
    ' running. The result picks which trial message License_eventLicense shows.
    If Process.GetProcessesByName("StudyServer").Length > 0 Then
      Return True
    ElseIf Process.GetProcessesByName("StudyServerTester.vshost").Length > 0 Then
      Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' Handles every license reply. The timer is stopped first, and each reply kind (SWID list,
  ''' granted license, seat count, release) is handled in its own block below.
  ''' </summary>
  Private Sub License_eventLicense(ByVal reply As STM.Events.LicenseReply) Handles m_iCommon.eventLicense


    If APPMODEL.ApplicationShuttingDown Then
      Return
    End If

    If APPVIEW.InvokeRequired Then
      APPVIEW.BeginInvoke(New License_eventLicense_Delegate(AddressOf License_eventLicense), New Object() {reply})
      Return
    End If

    ' ------------------------------------------------      
    tmrLicenseTimeOut.Enabled = False
    APPLOG.WriteLine("-> License_eventLicense      Action: " & reply.Action.ToString & "  Result: " & reply.Result.ToString)

    ' ------------------------------------------------      
    If reply.Action = ServerClientCommon.Command.ListAvailableSwids Then
      If reply.Result = ServerClientCommon.Result.Ok Then
        ' The number of SWIDs decides the path: none fails, one is mapped straight to a product
        ' ID, and more than one goes to a selection dialog; every path that does not return ends
        ' in RequestBasicLicense.
        Select Case reply.AvailableSWIDs.Count
          Case 0
            APPLOG.WriteLine("Received license ids          Count: " & reply.AvailableSWIDs.Count.ToString)
            ShowLicenseFailedMessage()
            Return

          Case 1
            With reply.AvailableSWIDs(0)
              APPLOG.WriteLine("Received license ids         SWID: " & .SWID)
              ' This mapping is the reverse of the one in RequestBasicLicense, except that 98 is
              ' never produced. For example, a single STUDY_700 SWID sets ProductID 91, and
              ' RequestBasicLicense then asks for STUDY_700.
              Select Case .SWID
                Case CMCCommon.ProductCodes.STUDY_1200
                  APPMODEL.License.ProductID = 92
                Case CMCCommon.ProductCodes.STUDY_700
                  APPMODEL.License.ProductID = 91
                Case CMCCommon.ProductCodes.STUDY_500
                  APPMODEL.License.ProductID = 90
                Case CMCCommon.ProductCodes.STUDY_PRIMARY
                  APPMODEL.License.ProductID = 96
                Case CMCCommon.ProductCodes.BELLAVEX_VOICENET
                  APPMODEL.License.ProductID = 97
                Case Else
                  ShowLicenseFailedMessage()
                  Return
              End Select
            End With

          Case Else
            APPLOG.WriteLine("Received license ids          Count: " & reply.AvailableSWIDs.Count.ToString)

            ' A trial license is present.
            For Each alSwid As SwidResult In reply.AvailableSWIDs
              ' The first trial SWID in the list decides: its expiry date is shown and the trial
              ' dialog runs. The method returns either way, so later entries and the plain
              ' selection dialog are not reached.
              If alSwid.IsTrial Then

                If IsStudyServerRunning() = True Then
                  ShowLicenseNotActivatedMessage(alSwid.ExpireDate)
                Else
                  ShowLicenseActivationMessage(alSwid.ExpireDate)
                End If

                ' False means no product was confirmed, so the application shuts down; True means
                ' ProductID now holds the chosen product and that license is requested.
                If (SelectApplicationTrialType(reply.AvailableSWIDs, alSwid.ExpireDate) = False) Then
                  APPVIEW.SaveClassfileChanges(False)
                  MySTM.Dispose()

                  APPMODEL.Controller.ExitApplication(False)

                  Return
                Else
                  RequestBasicLicense()
                  Return
                End If
              End If
            Next


            ' With no trial present, the plain selection dialog is shown; a False result shuts the
            ' application down the same way.
            If SelectApplicationType(reply.AvailableSWIDs) = False Then
              APPVIEW.SaveClassfileChanges(False)
              MySTM.Dispose()

              APPMODEL.Controller.ExitApplication(False)

              Return
            End If

        End Select

        RequestBasicLicense()
        Return

      End If

      ' Any result other than Ok for the SWID list ends in the failure message.
      ShowLicenseFailedMessage()
      Return

    End If

    ' ------------------------------------------------
    If (reply.Action = ServerClientCommon.Command.GetLicense) Then
      If (reply.Result = ServerClientCommon.Result.Ok) Then
        APPLOG.WriteLine("Received license             SWID: " & reply.License.ProductId & "  User: " & reply.License.LicenseUser & "  AllowedUsers: " & reply.License.AllowedUsers)

        ' ****************************************
        ' Serial number license
        ' ****************************************
        APPMODEL.License.LicInfo = reply.License

        ' ****************************************
        ' Set global license properties here
        ' ****************************************
        If APPMODEL.License.ProductID = 92 Then
          ' For product 92, MP3, screen recording and their ModuleInfo bit are enabled only for a
          ' non-trial license whose product code is not TRAINING. Text to speech and its bit are
          ' enabled either way.
          If APPMODEL.License.LicInfo.IsTrial = False And APPMODEL.License.LicInfo.ProductCode <> "TRAINING" Then
            APPMODEL.Mp3LicenseAvailable = True
            APPMODEL.ScreenRecordAvailable = True
            APPMODEL.ModuleInfo = APPMODEL.ModuleInfo Or 1024
          End If
          APPMODEL.TextToSpeechLicenseAvailable = True
          APPMODEL.ModuleInfo = APPMODEL.ModuleInfo Or 2048
        End If

        ' Product 97 turns off tutor selection at startup and sets login mode 0 in both the
        ' settings and the model.
        If (APPMODEL.License.ProductID = 97) Then
          APPMODEL.SelectTutorAtStartup = False
          APPSETTINGS.TutorLoginMode = 0
          APPMODEL.TutorLoginMode = 0
        End If

        ' Every product ends up with whiteboard and streaming enabled; 96 also enables content
        ' exercises and the same login settings as 97.
        If APPMODEL.License.ProductID = 96 Then
          APPMODEL.WhiteboardEnabled = True
          APPMODEL.VideoStreamingEnabled = True
          APPMODEL.ContentExerciseAvailable = True
          APPMODEL.SelectTutorAtStartup = False
          APPSETTINGS.TutorLoginMode = 0
          APPMODEL.TutorLoginMode = 0
        Else
          APPMODEL.WhiteboardEnabled = True
          APPMODEL.VideoStreamingEnabled = True
        End If

        ' ****************************************
        ' Check if license is time limited
        ' ****************************************
        If reply.License.IsTimeLimited = True Then

          APPLOG.WriteLine("                             Expiration date: " & reply.License.ExpirationDate.ToString)
          ShowTimeLimitedLicenseMessage(reply.License.ExpirationDate, reply.License.IsTrial)

        End If

        ' Runs after every flag above is set. The corridor gets AllowedUsers as both the total and
        ' the available count; a ListAvailableSeats reply updates the same counts later.
        SetVideoStreamerProperties()
        APPVIEW.BasicModuleValidated()
        APPVIEW.SetRippingtoolMenuItemVisibility()
        fCorridor.LicenseUsersCountChanged(reply.License.AllowedUsers, reply.License.AllowedUsers)
        ' A missing or empty license user adds the unbound-server notice.
        If reply.License.LicenseUser Is Nothing OrElse reply.License.LicenseUser.Equals("") Then
          APPVIEW.AddServerUnboundNotify()
        End If
        APPMODEL.Controller.CheckModuleLicenses()
      Else
        ShowLicenseFailedMessage()
      End If
    End If

    ' ------------------------------------------------      
    If (reply.Action = ServerClientCommon.Command.ListAvailableSeats) Then
      ' Only the first SWID in the seat reply is read, giving the total and available counts.
      Dim tmpSwid As SwidResult = reply.AvailableSWIDs.Item(0)
      fCorridor.LicenseUsersCountChanged(tmpSwid.TotalLicenseCount, tmpSwid.AvailableLicenseCount)
    End If

    ' ------------------------------------------------      
    If (reply.Action = ServerClientCommon.Command.Release) Then
      APPLOG.WriteLine("-> License_eventLicense      State: Released")
      ' A release while connected shows a warning and exits; when not connected it is only logged.
      If (APPMODEL.Connected = True) Then
        APPLOG.WriteLine("-> LicenseCommon.Constants.State.Released      Inform user + Exiting application")
        MessageBox.Show(LOCAL.Text("APP_DLG_LICENSE_ERR_6", _
                                   "The License System has released the license for other’s use. Cannot continue with this instance."), _
                        BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning, _
                        MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)


        APPVIEW.SaveClassfileChanges(False)
        MySTM.Dispose()

        APPMODEL.Controller.ExitApplication(False)

        Return

      End If

    End If

  End Sub

  ''' <summary>
  ''' Runs only when a request got no reply in time. The timer is disabled first so it does not fire
  ''' again while the modal dialog is open.
  ''' </summary>
  Private Sub tmrLicenseTimeOut_Tick(sender As Object, e As System.EventArgs) Handles tmrLicenseTimeOut.Tick
    'Timeout for used reply...
    tmrLicenseTimeOut.Enabled = False
    ' Interval is in milliseconds, so an interval of 30000 is logged as 30 seconds.
    APPLOG.WriteLine("License service has not responded to the licence query in " & CStr(tmrLicenseTimeOut.Interval / 1000) & " seconds -> Info to user")
    If MessageBox.Show(LOCAL.Text("APP_DLG_LICENSE_ERR_7", "The License Service has not responded to the licence query. Service may be shut down.") & vbCrLf & vbCrLf & _
                       LOCAL.Text("APP_DLG_LICENSE_ERR_9", _
                                  "Would you like to make a new license query now?"), _
                       BRAND.THISAPPLICATION_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, _
                       MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption) = DialogResult.Yes Then
      APPLOG.WriteLine("User decided to make a re-query...")
      ' RequestBasicLicense already re-arms the timer; the interval is then reset to
      ' m_iLicenseTimeOutInterval before enabling it again.
      RequestBasicLicense()
      tmrLicenseTimeOut.Interval = m_iLicenseTimeOutInterval
      tmrLicenseTimeOut.Enabled = True
    Else
      APPLOG.WriteLine("User decided to quit -> Exiting...")
      ' Quitting disposes MySTM and exits without the SaveClassfileChanges call that the other
      ' exit paths make.
      MySTM.Dispose()
      APPMODEL.Controller.ExitApplication(False)
    End If
  End Sub

  ''' <summary>
  ''' Reuses a selection form left in fSelectProd and creates one from prodIds only if none exists.
  ''' The form is disposed and the field cleared before every non-Abort return, so the next call
  ''' builds a new one.
  ''' </summary>
  Private Function SelectApplicationTrialType(prodIds As List(Of SwidResult), expireDate As String) As Boolean
    If fSelectProd Is Nothing Then
      fSelectProd = New frmProductSelection(prodIds)
    End If

    Dim dr As DialogResult

    With fSelectProd
      .Text = BRAND.THISAPPLICATION_NAME
      .lblTitle.Text = LOCAL.Text("AVALIC_TRIAL_TITLE", "Select your product")
      ' The trial expiry date is inserted as given, between the two localized sentences.
      .lblInfoText.Text = LOCAL.Text("AVALIC_TRIAL_INFO", "You may use Study without a license until") & " " & _
                          expireDate & vbNewLine & LOCAL.Text("AVALIC_TRIAL_INFO2", "Select the Study product you wish to use.")
      .btnOK.Text = LOCAL.Text("AVALIC_BTN_OK", "OK")
      .btnCancel.Text = LOCAL.Text("AVALIC_BTN_CANCEL", "Cancel")
      .btnOpenManager.Text = LOCAL.Text("AVALIC_BTN_SAVECONF", "Save default setting")
      .ToolTip1.SetToolTip(.btnCancel, LOCAL.Text("AVALIC_TTIP_EXIT", "Exits application"))
      .ToolTip1.SetToolTip(.btnOK, LOCAL.Text("AVALIC_TTIP_CONT", "Continues with requesting selected product license"))
      .ToolTip1.SetToolTip(.btnOpenManager, LOCAL.Text("AVALIC_TTIP_OPENCONFMAN", "Open configuration manager to save the product type setting permanently. Needs administrator rights"))
      .rb500.Text = LOCAL.Text("AVALIC_RB_500", "Study 500 for classroom management")
      .rb700.Text = LOCAL.Text("AVALIC_RB_700", "Study 700 for basic language teaching")
      .rb1200.Text = LOCAL.Text("AVALIC_RB_1200", "Study 1200 for advanced language teaching")
      .rbPrimary.Text = LOCAL.Text("AVALIC_RB_PRIMARY", "Primary School Language Lab")

      ' ShowDialog blocks until the user closes the form, and its result decides the branch below.
      dr = .ShowDialog()
    End With

    Dim applChanged As Boolean = False

    ' Abort exits the application here and returns False; the caller's False branch then runs as
    ' well.
    If dr = DialogResult.Abort Then
      MySTM.Dispose()

      APPMODEL.Controller.ExitApplication(False)

      Return False
    Else
      ' Only OK changes the product. The radio buttons are tested in the order primary, 1200, 700,
      ' 500, each setting ProductID, so if several were checked the last in that order wins.
      ' Cancel or any other result returns False, which makes the caller exit.
      If (dr = DialogResult.OK) Then
        If (fSelectProd.rbPrimary.Checked) Then
          APPMODEL.License.ProductID = 96
        End If
        If (fSelectProd.rb1200.Checked) Then
          APPMODEL.License.ProductID = 92
        End If
        If (fSelectProd.rb700.Checked) Then
          APPMODEL.License.ProductID = 91
        End If
        If (fSelectProd.rb500.Checked) Then
          APPMODEL.License.ProductID = 90
        End If
        applChanged = True
      End If

      fSelectProd.Dispose()
      fSelectProd = Nothing

      Return applChanged
    End If
  End Function


  ''' <summary>
  ''' Same flow as SelectApplicationTrialType without an expiry date; only the title and info texts
  ''' differ.
  ''' </summary>
  Private Function SelectApplicationType(prodIds As List(Of SwidResult)) As Boolean
    If fSelectProd Is Nothing Then
      fSelectProd = New frmProductSelection(prodIds)
    End If

    Dim dr As DialogResult

    With fSelectProd
      .Text = BRAND.THISAPPLICATION_NAME
      .lblTitle.Text = LOCAL.Text("AVALIC_TITLE", "Available product types")
      .lblInfoText.Text = LOCAL.Text("AVALIC_INFO", "Select the product to be used with this instance")
      .btnOK.Text = LOCAL.Text("AVALIC_BTN_OK", "OK")
      .btnCancel.Text = LOCAL.Text("AVALIC_BTN_CANCEL", "Cancel")
      .btnOpenManager.Text = LOCAL.Text("AVALIC_BTN_SAVECONF", "Save default setting")
      .ToolTip1.SetToolTip(.btnCancel, LOCAL.Text("AVALIC_TTIP_EXIT", "Exits application"))
      .ToolTip1.SetToolTip(.btnOK, LOCAL.Text("AVALIC_TTIP_CONT", "Continues with requesting selected product license"))
      .ToolTip1.SetToolTip(.btnOpenManager, LOCAL.Text("AVALIC_TTIP_OPENCONFMAN", "Open configuration manager to save the product type setting permanently. Needs administrator rights"))
      .rb500.Text = LOCAL.Text("AVALIC_RB_500", "Study 500 for classroom management")
      .rb700.Text = LOCAL.Text("AVALIC_RB_700", "Study 700 for basic language teaching")
      .rb1200.Text = LOCAL.Text("AVALIC_RB_1200", "Study 1200 for advanced language teaching")
      .rbPrimary.Text = LOCAL.Text("AVALIC_RB_PRIMARY", "Primary School Language Lab")

      dr = .ShowDialog()
    End With

    Dim applChanged As Boolean = False

    ' As in the trial dialog, Abort exits here. OK maps the checked button to ProductID 96, 92, 91
    ' or 90 and returns True, and anything else returns False.
    If dr = DialogResult.Abort Then
      MySTM.Dispose()

      APPMODEL.Controller.ExitApplication(False)

      Return False
    Else
      If (dr = DialogResult.OK) Then
        If (fSelectProd.rbPrimary.Checked) Then
          APPMODEL.License.ProductID = 96
        End If
        If (fSelectProd.rb1200.Checked) Then
          APPMODEL.License.ProductID = 92
        End If
        If (fSelectProd.rb700.Checked) Then
          APPMODEL.License.ProductID = 91
        End If
        If (fSelectProd.rb500.Checked) Then
          APPMODEL.License.ProductID = 90
        End If
        applChanged = True
      End If

      ' Disposing and clearing the field lets the next call build a form from the new SWID list.
      fSelectProd.Dispose()
      fSelectProd = Nothing

      Return applChanged
    End If
  End Function

#End Region

End Class
