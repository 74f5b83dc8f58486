' Stand-in for the state manager client's event source: every I*Events interface of STM.Events,
' the property hooks, and the posting of events to the client's thread.
Imports System.Threading
Imports STM.Enums
Imports STM.Events
Imports STM.Objects

Namespace STM

    Friend Class ClientEvents
        Implements IStateManagerEvents, ICommonEvents, IScreenEvents, IAudioEvents, IMixerEvents, IPlayerEvents,
                   IStreamerEvents, IMarkerEvents, IWorkstationEvents, IFileEvents

        ''' <summary>Where events are posted; without one they are raised at once.</summary>
        Friend Context As SynchronizationContext
        Private m_bShutdown As Boolean
        Private ReadOnly m_Hooks As New List(Of KeyValuePair(Of String, [Delegate]))

        Friend Sub Post(ByVal a_pAction As Action)
            If m_bShutdown Then Return
            If Context Is Nothing Then
                a_pAction()
            Else
                Context.Post(Sub(state)
                                 If Not m_bShutdown Then a_pAction()
                             End Sub, Nothing)
            End If
        End Sub

        Friend Sub Shutdown()
            m_bShutdown = True
            m_Hooks.Clear()
        End Sub

#Region " Property hooks "

        Public Sub HookProperty(ByVal a_strPath As String, ByVal a_pHandler As [Delegate]) Implements IStateManagerEvents.HookProperty
            m_Hooks.Add(New KeyValuePair(Of String, [Delegate])(a_strPath, a_pHandler))
        End Sub

        Public Sub UnhookProperty(ByVal a_strPath As String, ByVal a_pHandler As [Delegate]) Implements IStateManagerEvents.UnhookProperty
            m_Hooks.Remove(New KeyValuePair(Of String, [Delegate])(a_strPath, a_pHandler))
        End Sub

        ''' <summary>
        ''' Tells each handler hooked to a_strPath for the kind of a_pItem that the state changed. A
        ''' recorded request's name (a_strName, the path's last part) is one part, even when it
        ''' holds a separator.
        ''' </summary>
        Friend Sub StateChanged(ByVal a_pRoom As ClassRoom, ByVal a_pItem As Item, ByVal a_strPath As String, ByVal a_pNode As StateNode, ByVal a_Operation As StateOperation, Optional ByVal a_strName As String = Nothing)
            For Each hook As KeyValuePair(Of String, [Delegate]) In m_Hooks.ToArray
                If Not Fits(hook.Key, a_strPath, a_strName) Then Continue For
                Dim handler As [Delegate] = hook.Value
                If TypeOf a_pItem Is User AndAlso TypeOf handler Is STMUserPropertyChanged Then
                    Post(Sub() DirectCast(handler, STMUserPropertyChanged)(a_pRoom, DirectCast(a_pItem, User), a_strPath, a_pNode, a_Operation))
                ElseIf TypeOf a_pItem Is Session AndAlso TypeOf handler Is STMSessionPropertyChanged Then
                    Post(Sub() DirectCast(handler, STMSessionPropertyChanged)(a_pRoom, DirectCast(a_pItem, Session), a_strPath, a_pNode, a_Operation))
                ElseIf TypeOf a_pItem Is ClassRoom AndAlso TypeOf handler Is STMClassRoomPropertyChanged Then
                    Post(Sub() DirectCast(handler, STMClassRoomPropertyChanged)(a_pRoom, a_strPath, a_pNode, a_Operation))
                End If
            Next
        End Sub

        ''' <summary>True when a_strPath has as many parts as a_strPattern and each part fits.</summary>
        Private Shared Function Fits(ByVal a_strPattern As String, ByVal a_strPath As String, ByVal a_strName As String) As Boolean
            If a_strPattern Is Nothing Then Return False
            Dim pattern As String() = a_strPattern.Split(Names._Separator(0))
            Dim parts As New List(Of String)
            If a_strName Is Nothing Then
                parts.AddRange(a_strPath.Split(Names._Separator(0)))
            Else
                parts.AddRange(a_strPath.Substring(0, a_strPath.Length - a_strName.Length - 1).Split(Names._Separator(0)))
                parts.Add(a_strName)
            End If
            If pattern.Length <> parts.Count Then Return False
            For i As Integer = 0 To pattern.Length - 1
                If pattern(i) <> Names.Wildcards._Any AndAlso pattern(i) <> parts(i) Then Return False
            Next
            Return True
        End Function

#End Region

#Region " State manager "

        Public Event eventConnected(ByVal a_pMe As IUser, ByVal a_bReconnected As Boolean) Implements IStateManagerEvents.eventConnected
        Public Event eventConnectionProblem() Implements IStateManagerEvents.eventConnectionProblem
        Public Event eventDisconnected() Implements IStateManagerEvents.eventDisconnected
        Public Event eventConnectionTimeout() Implements IStateManagerEvents.eventConnectionTimeout
        Public Event eventUncombatibleVersion() Implements IStateManagerEvents.eventUncombatibleVersion
        Public Event eventLoginStatusChanged(ByVal a_LoginStatus As LoginStatus) Implements IStateManagerEvents.eventLoginStatusChanged
        Public Event eventServerVersion(ByVal a_pVersionInfo As IVersionInfo) Implements IStateManagerEvents.eventServerVersion
        Public Event eventClassRoomChanged(ByVal a_pClassRoom As IClassRoom, ByVal a_StateOperation As StateOperation) Implements IStateManagerEvents.eventClassRoomChanged
        Public Event eventClassRoomUserChanged(ByVal a_pClassRoom As IClassRoom, ByVal a_pUser As IUser, ByVal a_StateOperation As StateOperation) Implements IStateManagerEvents.eventClassRoomUserChanged
        Public Event eventClassRoomSessionChanged(ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_StateOperation As StateOperation) Implements IStateManagerEvents.eventClassRoomSessionChanged
        Public Event eventSessionUserChanged(ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_pUser As IUser, ByVal a_StateOperation As StateOperation) Implements IStateManagerEvents.eventSessionUserChanged
        Public Event eventInternalException(ByVal a_pException As Exception) Implements IStateManagerEvents.eventInternalException

        Friend Sub RaiseConnected(ByVal a_pMe As IUser, ByVal a_bReconnected As Boolean)
            RaiseEvent eventConnected(a_pMe, a_bReconnected)
        End Sub

        Friend Sub RaiseDisconnected()
            RaiseEvent eventDisconnected()
        End Sub

        Friend Sub RaiseLoginStatus(ByVal a_Status As LoginStatus)
            RaiseEvent eventLoginStatusChanged(a_Status)
        End Sub

        Friend Sub RaiseServerVersion(ByVal a_pVersion As IVersionInfo)
            RaiseEvent eventServerVersion(a_pVersion)
        End Sub

        Friend Sub RaiseClassRoomChanged(ByVal a_pRoom As IClassRoom, ByVal a_Operation As StateOperation)
            RaiseEvent eventClassRoomChanged(a_pRoom, a_Operation)
        End Sub

        Friend Sub RaiseClassRoomUserChanged(ByVal a_pRoom As IClassRoom, ByVal a_pUser As IUser, ByVal a_Operation As StateOperation)
            RaiseEvent eventClassRoomUserChanged(a_pRoom, a_pUser, a_Operation)
        End Sub

        Friend Sub RaiseClassRoomSessionChanged(ByVal a_pRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_Operation As StateOperation)
            RaiseEvent eventClassRoomSessionChanged(a_pRoom, a_pSession, a_Operation)
        End Sub

        Friend Sub RaiseSessionUserChanged(ByVal a_pRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_pUser As IUser, ByVal a_Operation As StateOperation)
            RaiseEvent eventSessionUserChanged(a_pRoom, a_pSession, a_pUser, a_Operation)
        End Sub

#End Region

#Region " Operations "

        Public Event eventLicense(ByVal reply As LicenseReply) Implements ICommonEvents.eventLicense
        Public Event eventUserObjectReceived(ByVal a_pFrom As IUser, ByVal a_pClassRoom As IClassRoom, ByVal a_pObject As Object) Implements ICommonEvents.eventUserObjectReceived
        Public Event eventSessionObjectReceived(ByVal a_pFrom As IUser, ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_pObject As Object) Implements ICommonEvents.eventSessionObjectReceived
        Public Event eventRemoteControlScreenSize(ByVal a_pTo As IUser, ByVal a_iWidth As Integer, ByVal a_iHeight As Integer) Implements IScreenEvents.eventRemoteControlScreenSize
        Public Event eventThumbnailReceiveStop(ByVal a_pFrom As IUser) Implements IScreenEvents.eventThumbnailReceiveStop
        Public Event eventAudioLevel(ByVal a_iMicLevel As Integer, ByVal a_iSpeakerLevel As Integer) Implements IAudioEvents.eventAudioLevel
        Public Event eventMixerVolumeChanged(ByVal sender As Object, ByVal arg As Object) Implements IMixerEvents.eventMixerVolumeChanged
        Public Event eventPlayerAboutToOpenFile As STMPlayerAboutToOpenFile Implements IPlayerEvents.eventPlayerAboutToOpenFile
        Public Event eventPlayerAnnotationCallback As STMPlayerAnnotationCallback Implements IPlayerEvents.eventPlayerAnnotationCallback
        Public Event eventPlayerEventCallback As STMPlayerEventCallback Implements IPlayerEvents.eventPlayerEventCallback
        Public Event eventPlayerTimelineInfo As STMPlayerTimelineInfo Implements IPlayerEvents.eventPlayerTimelineInfo
        Public Event eventStreamerServersReceived(ByVal a_Servers As CMCCommon.StreamerServer()) Implements IStreamerEvents.eventStreamerServersReceived
        Public Event eventMarkerClosed() Implements IMarkerEvents.eventMarkerClosed
        Public Event eventApplicationListReceived(ByVal a_pFrom As IUser, ByVal a_pList As CMCCommon.CMCApplicationList) Implements IWorkstationEvents.eventApplicationListReceived
        Public Event eventFileStartSend(ByVal a_Args As FileStartEventArgs) Implements IFileEvents.eventFileStartSend
        Public Event eventFileStartReceive(ByVal a_Args As FileStartEventArgs) Implements IFileEvents.eventFileStartReceive
        Public Event eventFolderShare(ByVal share As FolderShareEventArgs) Implements IFileEvents.eventFolderShare
        Public Event eventFolderUpdated(ByVal a_Args As FolderUpdatedEventArgs) Implements IFileEvents.eventFolderUpdated
        Public Event eventFileListReceived(ByVal a_Args As FileListReceivedEventArgs) Implements IFileEvents.eventFileListReceived
        Public Event eventShareListReceived(ByVal a_Args As ShareListReceivedEventArgs) Implements IFileEvents.eventShareListReceived

        Friend Sub RaiseLicense(ByVal a_pReply As LicenseReply)
            RaiseEvent eventLicense(a_pReply)
        End Sub

        Friend Sub RaiseRemoteControlScreenSize(ByVal a_pTo As IUser, ByVal a_iWidth As Integer, ByVal a_iHeight As Integer)
            RaiseEvent eventRemoteControlScreenSize(a_pTo, a_iWidth, a_iHeight)
        End Sub

        Friend Sub RaiseThumbnailReceiveStop(ByVal a_pFrom As IUser)
            RaiseEvent eventThumbnailReceiveStop(a_pFrom)
        End Sub

        Friend Sub RaiseMarkerClosed()
            RaiseEvent eventMarkerClosed()
        End Sub

        Friend Sub RaiseStreamerServersReceived(ByVal a_pServers As CMCCommon.StreamerServer())
            RaiseEvent eventStreamerServersReceived(a_pServers)
        End Sub

        Friend Sub RaiseApplicationListReceived(ByVal a_pFrom As IUser, ByVal a_pList As CMCCommon.CMCApplicationList)
            RaiseEvent eventApplicationListReceived(a_pFrom, a_pList)
        End Sub

        Friend Sub RaiseFileStartSend(ByVal a_pArgs As FileStartEventArgs)
            RaiseEvent eventFileStartSend(a_pArgs)
        End Sub

        Friend Sub RaiseFolderShare()
            RaiseEvent eventFolderShare(New FolderShareEventArgs)
        End Sub

#End Region

    End Class

End Namespace
