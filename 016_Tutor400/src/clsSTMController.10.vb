' Declares private delegate types inside the partial clsSTMController. Each is a Sub whose
' parameters repeat the signature of one STM, screen, streamer or workstation notification, so a
' handler of that shape can be wrapped as a delegate object and called later. Being Private, these
' types are visible to every part of this partial class but to nothing outside it.
#Region "Imports"

Imports System.Configuration.Install
Imports System.Management
Imports STM
Imports CMCCommon

Imports Tutor400.Dialogs
Imports Tutor400.Download
Imports Tutor400.My.Resources
Imports STM.Security
Imports STM.Objects

#End Region

Partial Public Class clsSTMController

    ''' <summary>
    ''' Width and height arrive as plain integers alongside the target user, and nothing here limits
    ''' their range.
    ''' </summary>
    Private Delegate Sub Screen_eventRemoteControlScreenSize_Delegate(ByVal a_pTo As STM.Objects.IUser, ByVal a_iWidth As Integer, ByVal a_iHeight As Integer)
    Private Delegate Sub STM_eventServerVersion_Delegate(ByVal a_pVersionInfo As STM.Events.IVersionInfo)
    ''' <summary>
    ''' The StateOperation travels with the classroom, session and user, so one signature serves
    ''' every operation the enum defines.
    ''' </summary>
    Private Delegate Sub STM_eventSessionUserChanged_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_pUser As STM.Objects.IUser, ByVal a_StateOperation As STM.Enums.StateOperation)
    ''' <summary>
    ''' Mirrors the session property shape below, but keyed by user instead of session.
    ''' </summary>
    Private Delegate Sub UserProperty_changed_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pUser As STM.Objects.IUser, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
    Private Delegate Sub Streamer_eventStreamerServersReceived_Delegate(ByVal a_pServers As CMCCommon.StreamerServer())
    Private Delegate Sub STM_eventInternalException_Delegate(ByVal a_pException As System.Exception)
    Private Delegate Sub STM_eventLoginStatusChanged_Delegate(ByVal a_LoginStatus As STM.Enums.LoginStatus)
    ''' <summary>
    ''' These session delegates share one parameter list: classroom, session, property name, new
    ''' value as an IStateList, and the StateOperation applied. Only their names differ, which keeps
    ''' each handler's delegate a distinct type.
    ''' </summary>
    Private Delegate Sub SessionPropertyChanged_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
    Private Delegate Sub Session_LaunchFile_Changed_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
    Private Delegate Sub Session_Audio_changed_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
    Private Delegate Sub User_Audio_changed_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pUser As STM.Objects.IUser, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
    Private Delegate Sub Session_LaunchProgram_Changed_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pSession As STM.Objects.ISession, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)
    Private Delegate Sub User_LaunchProgram_Changed_Delegate(ByVal a_pClassRoom As STM.Objects.IClassRoom, ByVal a_pUser As STM.Objects.IUser, ByVal a_strName As String, ByVal a_pValue As STM.Objects.IStateList, ByVal a_StateOperation As STM.Enums.StateOperation)

    ''' <summary>
    ''' The sending user is passed as the source here, with no classroom argument.
    ''' </summary>
    Private Delegate Sub WorkStation_eventApplicationListReceived_Delegate(ByVal a_pFrom As STM.Objects.IUser, ByVal a_pList As CMCApplicationList)
    Private Delegate Sub Screen_eventThumbnailReceiveStop_Delegate(ByVal a_pFrom As STM.Objects.IUser)
    ''' <summary>
    ''' Takes no arguments, so it can wrap a parameterless disposal routine.
    ''' </summary>
    Private Delegate Sub ScreenView_Dispose_Delegate()


End Class
