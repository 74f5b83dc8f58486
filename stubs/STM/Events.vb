' Stand-in for the state manager's STM.Events: the events that the client raises, the handlers
' that can be hooked to changes of named states, and the event arguments and replies.
Imports STM.Enums
Imports STM.Objects

Namespace STM.Events

    Public Delegate Sub STMUserPropertyChanged(ByVal a_pClassRoom As IClassRoom, ByVal a_pUser As IUser, ByVal a_strName As String, ByVal a_pValue As IStateList, ByVal a_StateOperation As StateOperation)
    Public Delegate Sub STMSessionPropertyChanged(ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_strName As String, ByVal a_pValue As IStateList, ByVal a_StateOperation As StateOperation)
    Public Delegate Sub STMClassRoomPropertyChanged(ByVal a_pClassRoom As IClassRoom, ByVal a_strName As String, ByVal a_pValue As IStateList, ByVal a_StateOperation As StateOperation)

    Public Delegate Sub STMPlayerEventCallback(ByVal a_PlayerEvent As NCommon.TEventCallback)
    Public Delegate Sub STMPlayerAnnotationCallback(ByVal a_Type As NCommon.TAnnotationCallType, ByRef a_Annotation As NCommon.IPlayerAnnotation)
    Public Delegate Sub STMPlayerAboutToOpenFile()
    Public Delegate Sub STMPlayerTimelineInfo()

    Public Interface IVersionInfo
        ReadOnly Property Major As Integer
        ReadOnly Property Minor As Integer
    End Interface

    ''' <summary>The licence service's answer to a request (Action).</summary>
    Public Class LicenseReply
        Public Property Action As Pridelio.Licensing.ServerClientCommon.Command
        Public Property Result As Pridelio.Licensing.ServerClientCommon.Result
        Public Property AvailableSWIDs As New List(Of Pridelio.Licensing.SwidResult)
        Public Property License As Pridelio.Licensing.License
    End Class

    Public Interface IStateManagerEvents
        Event eventConnected(ByVal a_pMe As IUser, ByVal a_bReconnected As Boolean)
        Event eventConnectionProblem()
        Event eventDisconnected()
        Event eventConnectionTimeout()
        Event eventUncombatibleVersion()
        Event eventLoginStatusChanged(ByVal a_LoginStatus As LoginStatus)
        Event eventServerVersion(ByVal a_pVersionInfo As IVersionInfo)
        Event eventClassRoomChanged(ByVal a_pClassRoom As IClassRoom, ByVal a_StateOperation As StateOperation)
        Event eventClassRoomUserChanged(ByVal a_pClassRoom As IClassRoom, ByVal a_pUser As IUser, ByVal a_StateOperation As StateOperation)
        Event eventClassRoomSessionChanged(ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_StateOperation As StateOperation)
        Event eventSessionUserChanged(ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_pUser As IUser, ByVal a_StateOperation As StateOperation)
        Event eventInternalException(ByVal a_pException As Exception)
        ''' <summary>
        ''' Calls a_pHandler for every change of a state whose path fits a_strPath (Wildcards._Any
        ''' fits any one part). The handler's type says whose states it hears: an
        ''' STMUserPropertyChanged a user's, an STMSessionPropertyChanged a session's, an
        ''' STMClassRoomPropertyChanged a classroom's.
        ''' </summary>
        Sub HookProperty(ByVal a_strPath As String, ByVal a_pHandler As [Delegate])
        Sub UnhookProperty(ByVal a_strPath As String, ByVal a_pHandler As [Delegate])
    End Interface

    Public Interface ICommonEvents
        Event eventLicense(ByVal reply As LicenseReply)
        Event eventUserObjectReceived(ByVal a_pFrom As IUser, ByVal a_pClassRoom As IClassRoom, ByVal a_pObject As Object)
        Event eventSessionObjectReceived(ByVal a_pFrom As IUser, ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_pObject As Object)
    End Interface

    Public Interface IScreenEvents
        Event eventRemoteControlScreenSize(ByVal a_pTo As IUser, ByVal a_iWidth As Integer, ByVal a_iHeight As Integer)
        Event eventThumbnailReceiveStop(ByVal a_pFrom As IUser)
    End Interface

    Public Interface IAudioEvents
        Event eventAudioLevel(ByVal a_iMicLevel As Integer, ByVal a_iSpeakerLevel As Integer)
    End Interface

    Public Interface IMixerEvents
        Event eventMixerVolumeChanged(ByVal sender As Object, ByVal arg As Object)
    End Interface

    Public Interface IPlayerEvents
        Event eventPlayerAboutToOpenFile As STMPlayerAboutToOpenFile
        Event eventPlayerAnnotationCallback As STMPlayerAnnotationCallback
        Event eventPlayerEventCallback As STMPlayerEventCallback
        Event eventPlayerTimelineInfo As STMPlayerTimelineInfo
    End Interface

    Public Interface IStreamerEvents
        Event eventStreamerServersReceived(ByVal a_Servers As CMCCommon.StreamerServer())
    End Interface

    Public Interface IMarkerEvents
        Event eventMarkerClosed()
    End Interface

    Public Interface IWorkstationEvents
        Event eventApplicationListReceived(ByVal a_pFrom As IUser, ByVal a_pList As CMCCommon.CMCApplicationList)
    End Interface

    Public Interface IFileEvents
        Event eventFileStartSend(ByVal a_Args As FileStartEventArgs)
        Event eventFileStartReceive(ByVal a_Args As FileStartEventArgs)
        Event eventFolderShare(ByVal share As FolderShareEventArgs)
        Event eventFolderUpdated(ByVal a_Args As FolderUpdatedEventArgs)
        Event eventFileListReceived(ByVal a_Args As FileListReceivedEventArgs)
        Event eventShareListReceived(ByVal a_Args As ShareListReceivedEventArgs)
    End Interface

    ''' <summary>A transfer has begun; its progress is reported by TransferArgs.Transfer.</summary>
    Public Class FileStartEventArgs
        Inherits EventArgs
        Public Sub New(ByVal a_pSession As ISession, ByVal a_pTransferArgs As CMC.FileUtility.TransferUpdatedEventArgs)
            Session = a_pSession
            TransferArgs = a_pTransferArgs
        End Sub
        ''' <summary>The session sent to, or Nothing.</summary>
        Public ReadOnly Property Session As ISession
        Public ReadOnly Property TransferArgs As CMC.FileUtility.TransferUpdatedEventArgs
    End Class

    Public Class FolderShareEventArgs
        Inherits EventArgs
    End Class

    Public Class FolderUpdatedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal a_strPath As String)
            Path = a_strPath
        End Sub
        Public ReadOnly Property Path As String
    End Class

    Public Class FileListReceivedEventArgs
        Inherits EventArgs
    End Class

    Public Class ShareListReceivedEventArgs
        Inherits EventArgs
    End Class

End Namespace
