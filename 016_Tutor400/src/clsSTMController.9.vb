' Turns requests from the tutor application into streaming, whiteboard and wake-on-LAN operations
' on the STM connection, and feeds streamer server lists back into the application model. The
' start and stop methods resolve their destination in the same way: a user object, the active
' session's type, or the exact Classroom object. Each is mapped to its STM counterpart and passed,
' cast to STM.Objects.IItem, to m_STM together with the classroom. StreamStart copies the
' application-wide stream settings held in APPMODEL.StreamSetupInfo, which
' SetVideoStreamerProperties fills, into every outgoing stream description. StreamStop refreshes
' the stream servers, and the server-list event is marshalled onto the UI thread before each
' server is handed to the controller.
Option Strict Off
Option Explicit On
Imports Tutor.Net
Imports Tutor.Net.LicenseModel
Imports Tutor.Tools
Imports Tutor.VideoStreamer
Imports BrandPridelio.TutorCommon
Imports Pridelio.Speech

Partial Public Class clsSTMController
    Implements IDisposable

    ''' <summary>
    ''' Delegate signatures that mirror the parameter lists of event handlers for audio, classroom
    ''' state, received objects, file transfer, licence, player and connection events.
    ''' </summary>
    Private Delegate Sub Audio_eventAudioLevel_Delegate(ByVal a_iMicLevel As Integer, ByVal a_iSpeakerLevel As Integer)
    Private Delegate Sub ClassroomPropertyChanged_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
    Private Delegate Sub Classroom_Audio_changed_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
    Private Delegate Sub Classroom_LaunchProgram_Changed_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
    Private Delegate Sub Common_eventSessionObjectReceived_Delegate(ByVal a_pFrom As STM.Objects.IUser, ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_pObject As Object)
    Private Delegate Sub Common_eventUserObjectReceived_Delegate(ByVal a_pFrom As STM.Objects.IUser, ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pObject As Object)
    ''' <summary>
    ''' Members take the default values 0, 1 and 2 in declaration order, so Disconnected is also the
    ''' value of an unassigned variable of this type.
    ''' </summary>
    Private Enum ConnectionStatus As Integer
        Disconnected
        Connecting
        LoggingIn
    End Enum
    ''' <summary>
    ''' Unlike the private delegates, this one is public, and the annotation is passed ByRef so a
    ''' target can replace the caller's annotation object.
    ''' </summary>
    Public Delegate Sub Delegate_Player_eventPlayerAnnotationCallback(ByVal a_Type As NCommon.TAnnotationCallType, ByRef a_Annotation As NCommon.IPlayerAnnotation)

    Private Delegate Sub FileReceiveEnded_Delegate(ByVal a_Args As CMC.FileUtility.TransferEndedEventArgs)

    Private Delegate Sub FileTransferEnded_Delegate(ByVal a_Args As CMC.FileUtility.TransferEndedEventArgs)

    Private Delegate Sub FileTransferStatusChanged_Delegate(ByVal a_Args As CMC.FileUtility.TransferUpdatedEventArgs)
    Private Delegate Sub License_eventLicense_Delegate(ByVal reply As STM.Events.LicenseReply)
    Private Delegate Sub Marker_eventMarkerClosed_Delegate()
    Private Delegate Sub Mixer_eventMixerVolumeChanged_Delegate(ByVal sender As Object, ByVal arg As Object)
    Private Delegate Sub Player_eventPlayerAnnotationCallback_Delegate(ByVal a_Type As NCommon.TAnnotationCallType, ByRef a_Annotation As NCommon.IPlayerAnnotation)
    Private Delegate Sub Player_eventPlayerEventCallback_Delegate(ByVal a_PlayerEvent As NCommon.TEventCallback)
    Private Delegate Sub STM_eventClassRoomChanged_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_StateOperation As STM.Enums.StateOperation)
    Private Delegate Sub STM_eventClassRoomSessionChanged_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_StateOperation As STM.Enums.StateOperation)
    Private Delegate Sub STM_eventClassRoomUserChanged_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pUser As STM.Objects.IUser, ByVal a_StateOperation As STM.Enums.StateOperation)

    Private Delegate Sub STM_eventConnected_Delegate(ByVal a_pMe As STM.Objects.IUser, ByVal a_bReconnected As Boolean)
    Private Delegate Sub STM_eventConnectionProblem_Delegate()
    Private Delegate Sub STM_eventConnectionTimeout_Delegate()
    Private Delegate Sub STM_eventDisconnected_Delegate()

    ''' <summary>
    ''' Sends a stream start or join to a user, a session or the whole classroom. The caller's
    ''' oStream table is changed in place. Returns False for a Nothing destination, a destination
    ''' without an STM object, an unknown destination (Exit Function leaves the default False), or
    ''' any streamer exception caught below. Returns True once Join or Start returns normally.
    ''' </summary>
    Public Function StreamStart(ByVal oDest As Object, ByVal oStream As Hashtable) As Boolean
        'MAY 16 09 SR5
        Dim sLogStr, sMessage As String
        'End

        If oDest Is Nothing Then
            APPLOG.WriteLine("StreamStart failed. Destination was NOTHING")
            Return False
        End If

        ' Starts empty so that a non-empty message after the Try block means exactly that one of
        ' the handlers ran.
        sMessage = ""

        'AUG 12 09 SR5
        Dim oSessUser As Object
        'END

        Dim terr As NCommon.TError

        ' The test compares runtime types, so any object of the same type as MYWORKSTATION takes
        ' this branch, not only MYWORKSTATION itself; it must cast to clsUser.
        If oDest.GetType Is MYWORKSTATION.GetType Then
            'Live
            'AUG 12 09 SR5
            Dim oUser As clsUser
            oUser = CType(oDest, clsUser)
            ' A user with no STM counterpart cannot be addressed on the connection, so nothing is
            ' sent.
            If oUser.STMUser Is Nothing Then
                Return False
            End If
            oSessUser = oUser.STMUser
            'END

            If CBool(oStream(MySTM.STREAM_JOINSTREAM)) = True Then
                ' CBool of a missing table entry yields False, so a stream table without
                ' STREAM_JOINSTREAM is logged and sent as a start.
                sLogStr = "<- StreamJoin to user        ID: " & oUser.ID.ToString
            Else
                sLogStr = "<- StreamStart to user       ID: " & oUser.ID.ToString
            End If

            'MAY 16 09 SR5
            'These duplicate causes that when Tutor sends StreamStart to RC, Tutor created a Audio playback line to local sound card.  This caused a constant beep to happen in both Tutor and its controlled RC.
            'This change attempts to stop RC from creating its local USER Audio playback line
            If oDest Is MYWORKSTATION Then
                APPMODEL.ActiveSession.IPlayer.EventCall(NCommon.TEventCall.STOP_PLAY_ANNOTATION_AUDIO, terr, 0UI)
            End If
            'End

        ElseIf oDest.GetType Is APPMODEL.ActiveSession.GetType Then
            'AUG 12 09 SR5
            Dim oSession As clsSession
            ' Any object whose type matches the active session's type is accepted here, not only
            ' the active session.
            oSession = CType(oDest, clsSession)
            If oSession.STMSession Is Nothing Then
                Return False
            End If
            oSessUser = oSession.STMSession

            If CBool(oStream(MySTM.STREAM_JOINSTREAM)) = True Then
                sLogStr = "<- StreamJoin to session     ID: " & oSession.ID.ToString
            Else
                sLogStr = "<- StreamStart to session    ID: " & oSession.ID.ToString
            End If
        Else
            ' Without a classroom there is nothing to compare against and no classroom to pass to
            ' the streamer, so the call fails before logging.
            If Classroom Is Nothing Then
                Return False
            End If
            ' Reference identity: an object is treated as "all" only if it is this exact Classroom
            ' instance.
            If oDest Is Classroom Then
                'AUG 12 09 SR5
                oSessUser = Classroom

                If CBool(oStream(MySTM.STREAM_JOINSTREAM)) = True Then
                    sLogStr = "<- StreamJoin to all     "
                Else
                    sLogStr = "<- StreamStart to all      "
                End If
            Else
                ' Reached for objects that are neither the user type, the session type nor the
                ' classroom; Exit Function returns False.
                APPLOG.WriteLine("StreamStart failed.  Unknown destination.")
                Exit Function
            End If
        End If

        Try
            ' The caller's quality, size, deinterlace, norm and input values are always
            ' overwritten with the stored settings, each indexed by the integer value of its
            ' property key.
            oStream(Streamer.Properties.STREAM_VIDEO_QUALITY) = APPMODEL.StreamSetupInfo(CInt(Streamer.Properties.STREAM_VIDEO_QUALITY))
            oStream(Streamer.Properties.STREAM_VIDEO_SIZE) = APPMODEL.StreamSetupInfo(CInt(Streamer.Properties.STREAM_VIDEO_SIZE))
            oStream(Streamer.Properties.STREAM_VIDEO_DEINTERLACE) = APPMODEL.StreamSetupInfo(CInt(Streamer.Properties.STREAM_VIDEO_DEINTERLACE))
            oStream(Streamer.Properties.STREAM_NORM) = APPMODEL.StreamSetupInfo(CInt(Streamer.Properties.STREAM_NORM))
            oStream(Streamer.Properties.STREAM_VIDEO_INPUT) = APPMODEL.StreamSetupInfo(CInt(Streamer.Properties.STREAM_VIDEO_INPUT))

            ' A new live stream is forced to the Live source and its join flag is cleared, so the
            ' check further down always sends Start rather than Join for it.
            If CBool(oStream(MySTM.STREAM_NEWLIVESTREAM)) = True Then
                oStream(Streamer.Properties.STREAM_SOURCE) = Streamer.HttpTexts.Values.Source.Live
                oStream(MySTM.STREAM_JOINSTREAM) = False
            End If

            ' A missing file name becomes an empty string, so the log line and the streamer
            ' receive a string instead of Nothing.
            If oStream(Streamer.Properties.STREAM_FILENAME) Is Nothing Then
                oStream(Streamer.Properties.STREAM_FILENAME) = ""
            End If

            'MAY 20 09 SR5
            'When TS decides not to Send Join (and just instead send StartStream), this ensures that the MLMSG.MLN file will have the streamname variable correctly defined.
            'This parameter is also needed to be populated here, because Remote Control Mode later reads it in here from the MLMSG.MLN, then uses this to process ViewSTM
            m_sStreamGUIName = CStr(oStream(STREAM_GUINAME))

            ' CStr of a missing entry yields an empty string, so absent properties log as blanks
            ' rather than failing.
            APPLOG.WriteLine(sLogStr & "  ServerName: " & CStr(APPMODEL.VideoStreamServer.Server(Streamer.Properties.SERVER_NAME)) & "  Source: " & CStr(oStream(Streamer.Properties.STREAM_SOURCE)) & "  FileName: " & CStr(oStream(Streamer.Properties.STREAM_FILENAME)) & "  Quality: " & CStr(oStream(Streamer.Properties.STREAM_VIDEO_QUALITY)) & "  Size: " & CStr(oStream(Streamer.Properties.STREAM_VIDEO_SIZE)) & "  Deinterlace: " & CStr(oStream(Streamer.Properties.STREAM_VIDEO_DEINTERLACE)) & "  Norm: " & CStr(oStream(Streamer.Properties.STREAM_NORM)) & "  StreamName: " & CStr(oStream(Streamer.Properties.STREAM_NAME)) & "  VideoInput: " & CStr(oStream(Streamer.Properties.STREAM_VIDEO_INPUT)) & "  GUIName: " & CStr(oStream(STREAM_GUINAME)))

            Dim oDestObject As STM.Objects.IItem
            ' The STM user, session or classroom must implement IItem. An InvalidCastException
            ' from this line is not among the exceptions caught below.
            oDestObject = CType(oSessUser, STM.Objects.IItem)

            If CBool(oStream(MySTM.STREAM_JOINSTREAM)) = True Then
                ' Join and Start take the same arguments: classroom, destination item, the
                ' configured server description and the prepared stream table.
                m_STM.StreamerOperations.Join(Classroom, oDestObject, APPMODEL.VideoStreamServer.Server, oStream)
            Else
                m_STM.StreamerOperations.Start(Classroom, oDestObject, APPMODEL.VideoStreamServer.Server, oStream)
            End If

        Catch cpe As Streamer.Exceptions.CannotGetThisPropertyException
            ' Every handler follows the same pattern: flag that the application handles the
            ' exception itself, log it, and build a localized "Exception:/Source:" text. For
            ' example, a LoginException with message M and source S gives "Exception: M", a line
            ' break, then "Source: S". Exception types not listed propagate to the caller.
            APPMODEL.OwnExceptionHandling = True
            LogException(cpe)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & cpe.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & cpe.Source

        Catch csp As Streamer.Exceptions.CannotSetThisPropertyException
            APPMODEL.OwnExceptionHandling = True
            LogException(csp)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & csp.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & csp.Source

        Catch cue As Streamer.Exceptions.CommandUnknownException
            APPMODEL.OwnExceptionHandling = True
            LogException(cue)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & cue.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & cue.Source

        Catch fdnee As Streamer.Exceptions.FileDoesNotExistException
            APPMODEL.OwnExceptionHandling = True
            LogException(fdnee)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & fdnee.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & fdnee.Source

        Catch fee As Streamer.Exceptions.FileExistsException
            APPMODEL.OwnExceptionHandling = True
            LogException(fee)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & fee.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & fee.Source

        Catch ine As Streamer.Exceptions.InetException
            APPMODEL.OwnExceptionHandling = True
            LogException(ine)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & ine.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & ine.Source

        Catch le As Streamer.Exceptions.LoginException
            APPMODEL.OwnExceptionHandling = True
            LogException(le)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & le.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & le.Source

        Catch nspe As Streamer.Exceptions.NoSuchPropertyException
            APPMODEL.OwnExceptionHandling = True
            LogException(nspe)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & nspe.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & nspe.Source

        Catch nsse As Streamer.Exceptions.NoSuchStreamException
            APPMODEL.OwnExceptionHandling = True
            LogException(nsse)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & nsse.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & nsse.Source

        Catch npe As Streamer.Exceptions.NullPointerException
            APPMODEL.OwnExceptionHandling = True
            LogException(npe)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & npe.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & npe.Source

        Catch rife As Streamer.Exceptions.RunInitFirstException
            APPMODEL.OwnExceptionHandling = True
            LogException(rife)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & rife.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & rife.Source

        Catch sre As Streamer.Exceptions.SourceReservedException
            ' This and the next two exception types also put the classroom view into its
            ' hard-failed stream state before the common handling.
            APPMODEL.ClassroomControls.View.StreamHardFailed()

            APPMODEL.OwnExceptionHandling = True
            LogException(sre)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & sre.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & sre.Source

        Catch sne As Streamer.Exceptions.StreamNotCompleteException
            APPMODEL.ClassroomControls.View.StreamHardFailed()

            APPMODEL.OwnExceptionHandling = True
            LogException(sne)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & sne.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & sne.Source

        Catch ue As Streamer.Exceptions.UnknownException
            APPMODEL.ClassroomControls.View.StreamHardFailed()

            APPMODEL.OwnExceptionHandling = True
            LogException(ue)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & ue.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & ue.Source

        Catch uope As Streamer.Exceptions.UsernameOrPasswordNotSetException
            APPMODEL.OwnExceptionHandling = True
            LogException(uope)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & uope.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & uope.Source

        Catch nre As NullReferenceException
            ' A NullReferenceException from the property lookups or the streamer call is reported
            ' the same way as the streamer's own exceptions.
            APPMODEL.OwnExceptionHandling = True
            LogException(nre)
            sMessage = LOCAL.Text("APP_DLG_EXCEPTION", "Exception:") & " " & nre.Message & vbCrLf & LOCAL.Text("APP_DLG_EXCEPTION_SOURCE", "Source:") & " " & nre.Source

        End Try

        ' The wait message is closed before the modal box so it does not stay on screen behind the
        ' error.
        If sMessage.Length > 0 Then
            CloseWaitMessage()
            MessageBox.Show(LOCAL.Text("VSTREAM_DLG_EXCEPTION", "Exception while viewing video stream.") & vbCrLf & vbCrLf & sMessage, BRAND.THISAPPLICATION_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, LOCAL.MessageBoxOption)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Stops the stream for a user, a session or the whole classroom, resolving the destination
    ''' exactly as StreamStart does. Unlike StreamStart, exceptions from Stop are not caught here
    ''' and reach the caller.
    ''' </summary>
    Public Function StreamStop(ByVal oDest As Object) As Boolean
        'MAY 16 09 SR5
        Dim sLogStr As String
        'End

        If oDest Is Nothing Then
            APPLOG.WriteLine("StreamStop failed. Destination was NOTHING")
            Return False
        End If

        ' Kept as Object and cast to IItem only at the Stop call.
        Dim oDestObject As Object

        If oDest.GetType Is MYWORKSTATION.GetType Then
            'Live
            'AUG 12 09 SR5
            Dim oUser As clsUser

            oUser = CType(oDest, clsUser)
            If oUser.STMUser Is Nothing Then
                Return False
            End If
            oDestObject = oUser.STMUser
            'END

            sLogStr = "<- StreamStop to user        ID: " & oUser.ID.ToString
        ElseIf oDest.GetType Is APPMODEL.ActiveSession.GetType Then
            'AUG 12 09 SR5
            Dim oSession As clsSession

            oSession = CType(oDest, clsSession)
            If oSession.STMSession Is Nothing Then
                Return False
            End If
            oDestObject = oSession.STMSession
            'END
            sLogStr = "<- StreamStop to session     ID: " & oSession.ID.ToString
        Else

            If Classroom Is Nothing Then
                Return False
            End If
            If oDest Is Classroom Then
                'AUG 12 09 SR5
                oDestObject = Classroom
                'END
                sLogStr = "<- StreamStop to all      "
            Else
                APPLOG.WriteLine("StreamStop failed.  Unknown destination.")
                ' Unknown destinations leave with the default False and without a log of the stop.
                Exit Function
            End If
        End If

        'MAY 16 09 SR5
        APPLOG.WriteLine(sLogStr)

        ' Uses MySTM.Classroom as the classroom argument, while the null and identity checks above
        ' use Classroom.
        m_STM.StreamerOperations.Stop(MySTM.Classroom, CType(oDestObject, STM.Objects.IItem))

        'JULY 07 09 SR5
        If APPMODEL.ApplicationShuttingDown = False Then
            ' Skipped while the application shuts down; the server-list handler below also ignores
            ' events in that state.
            GetStreamServers()
        End If
        'END

        Return True
    End Function

    'MAY 05 09 SR5
    Public Shared Function IsLiveStream(ByVal oServer As CMCCommon.StreamerServer, ByRef sLiveStreamName As String) As Boolean
        ' Reports whether a server has a stream whose source is Live and, if so, writes that
        ' stream's name into sLiveStreamName. On any False return the ByRef name is left
        ' unchanged. A server with no streams returns False before any lookup.
        If oServer Is Nothing Then
            Return False
        End If

        If oServer.Streams.Length.Equals(0) Then
            Return False
        End If

        Dim oStream As New Hashtable

        ' A server may have streams but none with the Live source; the Nothing check below covers
        ' that case.
        oStream = oServer.GetStreamByProperty(Streamer.Properties.STREAM_SOURCE, Streamer.HttpTexts.Values.Source.Live)


        If oStream Is Nothing Then
            Return False
        Else
            sLiveStreamName = CStr(oStream(Streamer.Properties.STREAM_NAME))
            Return True
        End If
    End Function
    'End

    Private Sub Streamer_eventStreamerServersReceived(ByVal a_Servers() As CMCCommon.StreamerServer) Handles m_iStreamer.eventStreamerServersReceived
        'JULY 07 09 SR5
        If APPMODEL.ApplicationShuttingDown = True Then
            ' The shutdown check runs again when the marshalled call arrives on the UI thread, so
            ' a list queued just before shutdown is also dropped.
            Exit Sub
        End If
        'End

        If APPVIEW.InvokeRequired Then
            ' The array is packed as the single argument for the re-posted call. BeginInvoke
            ' returns at once, and the handler runs again on the UI thread, where InvokeRequired
            ' is False.
            Dim args() As Object = {a_Servers}
            APPVIEW.BeginInvoke(New Streamer_eventStreamerServersReceived_Delegate(AddressOf Me.Streamer_eventStreamerServersReceived), args) 'need to invoke it in order to  avoid invokation of COM from thread without STA
        Else
            ' A header line is always logged; an empty array produces no server lines and no
            ' controller calls.
            APPLOG.WriteLine("-> Streamer_eventStreamerServersReceived    ")
            Dim oServer As New CMCCommon.StreamerServer
            Dim i As Integer
            For i = 0 To a_Servers.Length - 1
                ' Each server is logged with its alive/connected state and file and stream counts,
                ' then handed to the controller, in array order.
                oServer = a_Servers(i)
                'JULY 07 09 SR2
                APPLOG.WriteLine("                             Server: " & CStr(oServer.Server(Streamer.Properties.SERVER_NAME)) & "  IsAlive: " & CStr(oServer.Server(Streamer.Properties.SERVER_ISALIVE)) & "  IsConnected: " & CStr(oServer.Server(Streamer.Properties.SERVER_ISCONNECTED)) & "  FilesCount: " & oServer.Files.Length.ToString & "  StreamsCount: " & oServer.Streams.Length.ToString)
                'End
                APPMODEL.Controller.StreamServerFound(oServer)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Set to True by SetVideoStreamerProperties on its first run with streaming enabled, after
    ''' which that method returns at once.
    ''' </summary>
    Private bb As Boolean

    ''' <summary>
    ''' Fills APPMODEL.StreamSetupInfo, the settings that StreamStart copies into each stream. The
    ''' flag is set before reading, so a failed read followed by defaults still counts as done.
    ''' </summary>
    Private Sub SetVideoStreamerProperties()
        If APPMODEL.VideoStreamingEnabled = False Then Exit Sub
        If bb = True Then Exit Sub
        bb = True

        ' When the stored settings cannot be read, defaults are taken from the shared arrays:
        ' element 0 for quality, size, norm and input, and element 1 for deinterlace.
        If APPSETTINGS.ReadVideoStreamerProperties(APPMODEL.StreamSetupInfo) = False Then
            'Not necessary to ResetVideoStreamerProperties - caller handles this
            APPMODEL.StreamSetupInfo(CInt(Streamer.Properties.STREAM_VIDEO_QUALITY)) = BrandPridelio.TutorCommon.Array.StreamVideoQuality(0)
            APPMODEL.StreamSetupInfo(CInt(Streamer.Properties.STREAM_VIDEO_SIZE)) = BrandPridelio.TutorCommon.Array.StreamVideoSize(0)
            APPMODEL.StreamSetupInfo(CInt(Streamer.Properties.STREAM_VIDEO_DEINTERLACE)) = BrandPridelio.TutorCommon.Array.StreamVideoDeinterlace(1)
            APPMODEL.StreamSetupInfo(CInt(Streamer.Properties.STREAM_NORM)) = BrandPridelio.TutorCommon.Array.StreamVideoNorm(0)
            APPMODEL.StreamSetupInfo(CInt(Streamer.Properties.STREAM_VIDEO_INPUT)) = BrandPridelio.TutorCommon.Array.StreamVideoInput(0)
        End If

    End Sub

    ''' <summary>
    ''' Sends wake-on-LAN to every user of every session through the session overload. It returns
    ''' True regardless of how many packets were actually sent.
    ''' </summary>
    Public Shared Function WakeOnLan() As Boolean
        Dim oSes As clsSession
        For Each oSes In APPMODEL.Sessions.Values
            WakeOnLan(oSes)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Iterates the session's users through the user overload, ignoring their individual results,
    ''' and returns True unless the session is Nothing.
    ''' </summary>
    Public Shared Function WakeOnLan(ByVal oSes As clsSession) As Boolean
        If oSes Is Nothing Then
            Return False
        End If

        Dim oUser As clsUser
        For Each oUser In oSes.Users.Values
            WakeOnLan(oUser)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Sends a wake-on-LAN packet to one user's MAC address.
    ''' </summary>
    Public Shared Function WakeOnLan(ByVal oUser As clsUser) As Boolean
        If oUser Is Nothing Then
            Return False
        End If

        ' An accepted user is logged as already running and connected, so no packet is sent.
        If oUser.Accepted = True Then
            APPLOG.WriteLine("WakeOnLan DISCARDED, because user PC is running (connected to STM).  User ID: " & oUser.ID.ToString)
            Return False
        End If

        ' An empty MAC address cannot be targeted; the attempt is logged and False is returned.
        If oUser.MACAddress.Length = 0 Then
            APPLOG.WriteLine("WakeOnLan could not be sent, because user MAC address is unknown.  User ID: " & oUser.ID.ToString)
            Return False
        End If

        APPLOG.WriteLine("<- WakeOnLan user            ID: " & oUser.ID.ToString & "  MAC address: " & oUser.MACAddress)
        ' Success is a return value of 0 from TOFWakeUpLan; any other value gives False.
        Return TOFWakeUpLan(oUser.MACAddress) = 0
    End Function

    ''' <summary>
    ''' Opens a whiteboard for a user, a session or the whole classroom, resolving the destination
    ''' as StreamStart does, then joins it from this side. Nothing, a missing STM object or an
    ''' unknown destination gives False.
    ''' </summary>
    Public Function WhiteBoardStart(ByVal oDest As Object) As Boolean
        If oDest Is Nothing Then
            APPLOG.WriteLine("WhiteBoardStart failed. Destination was NOTHING")
            Return False
        End If

        Dim oSessUser As Object
        Dim oDestObject As STM.Objects.IItem
        If oDest.GetType Is MYWORKSTATION.GetType Then
            'Live
            Dim oUser As clsUser
            oUser = CType(oDest, clsUser)
            If oUser.STMUser Is Nothing Then
                Return False
            End If
            oSessUser = oUser.STMUser
            APPLOG.WriteLine("<- WhiteBoardStart to user   ID: " & oUser.ID.ToString)
        ElseIf oDest.GetType Is APPMODEL.ActiveSession.GetType Then
            Dim oSession As clsSession
            oSession = CType(oDest, clsSession)
            If oSession.STMSession Is Nothing Then
                Return False
            End If
            oSessUser = oSession.STMSession
            APPLOG.WriteLine("<- WhiteBoardStart to ses    ID: " & oSession.ID.ToString)
        Else

            If Classroom Is Nothing Then
                Return False
            End If
            If oDest Is Classroom Then
                oSessUser = Classroom
                APPLOG.WriteLine("<- WhiteBoardStart to all    ")
            Else
                APPLOG.WriteLine("WhiteBoardStop failed.  Unknown destination.")
                ' Exit Function leaves the default False.
                Exit Function
            End If
        End If

        ' The current UI culture is saved to the user's registry settings before the whiteboard
        ' starts.
        RegCURRENTUSER.WhiteboardCulture = LOCAL.CurrentCulture
        oDestObject = CType(oSessUser, STM.Objects.IItem)
        ' Start must come before Join, because the join targets the whiteboard this call has just
        ' opened for the same destination.
        m_STM.WhiteboardOperations.Start(Classroom, oDestObject)

        APPLOG.WriteLine("<- WhiteBoardJoin Tutor      ID: " & oDestObject.ToString)
        m_STM.WhiteboardOperations.Join(Classroom, oDestObject)
        Return True
    End Function

    ''' <summary>
    ''' Closes a whiteboard for the same kinds of destination. It leaves first and then stops, the
    ''' reverse of the start-then-join order in WhiteBoardStart.
    ''' </summary>
    Public Function WhiteBoardStop(ByVal oDest As Object) As Boolean
        If oDest Is Nothing Then
            APPLOG.WriteLine("WhiteBoardStop failed. Destination was NOTHING")
            Return False
        End If

        Dim oSessUser As Object
        Dim oDestObject As STM.Objects.IItem
        If oDest.GetType Is MYWORKSTATION.GetType Then
            'Live
            Dim oUser As clsUser
            oUser = CType(oDest, clsUser)
            If oUser.STMUser Is Nothing Then
                Return False
            End If
            oSessUser = oUser.STMUser
            APPLOG.WriteLine("<- WhiteBoardStop to user    ID: " & oUser.ID.ToString)
        ElseIf oDest.GetType Is APPMODEL.ActiveSession.GetType Then
            Dim oSession As clsSession
            oSession = CType(oDest, clsSession)
            If oSession.STMSession Is Nothing Then
                Return False
            End If
            oSessUser = oSession.STMSession
            APPLOG.WriteLine("<- WhiteBoardStop to ses     ID: " & oSession.ID.ToString)
        Else

            If Classroom Is Nothing Then
                Return False
            End If
            If oDest Is Classroom Then
                oSessUser = Classroom
                APPLOG.WriteLine("<- WhiteBoardStop to all  ")
            Else
                APPLOG.WriteLine("WhiteBoardStop failed.  Unknown destination.")
                Exit Function
            End If
        End If
        oDestObject = CType(oSessUser, STM.Objects.IItem)
        ' Leaving comes before Stop so this side is out of the whiteboard before it is closed for
        ' the destination.
        m_STM.WhiteboardOperations.Leave(MySTM.Classroom, oDestObject)

        APPLOG.WriteLine("<- WhiteBoardLeave Tutor     ID: " & oDestObject.ToString)

        ' Like Leave, Stop receives MySTM.Classroom. Exceptions from either call are not caught
        ' here.
        m_STM.WhiteboardOperations.Stop(MySTM.Classroom, oDestObject)


        Return True
    End Function

End Class
