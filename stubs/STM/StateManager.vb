' Stand-in for the classroom state-manager server and its client API (STM.StateManager). Nothing
' here uses a network: the server lives in this process and keeps the classroom -> sessions ->
' users -> states tree in memory (StateTree.vb). Its events are posted to the thread that called
' Initialize, so they arrive after the call that caused them, in the order they were caused.
' The student workstations that are connected to the corridor are listed in STM.ini beside the
' program; device and workstation requests are recorded as states on their target and answered
' with the events a client waits for, and do no device work. A licence request is always refused.
Imports System.IO
Imports System.Threading
Imports STM.Enums
Imports STM.Events
Imports STM.Objects

Namespace STM

    Public Class StateManager

        Friend ReadOnly Server As New ServerState
        Friend ReadOnly ClientEvents As New ClientEvents
        Private ReadOnly m_Interface As ClientInterface
        Private ReadOnly m_Common As CommonOperations
        Private ReadOnly m_Screen As New ScreenOperations(Me)
        Private ReadOnly m_Audio As New AudioOperations(Me)
        Private ReadOnly m_Mixer As New MixerOperations(Me)
        Private ReadOnly m_Player As New PlayerOperations(Me)
        Private ReadOnly m_Streamer As New StreamerOperations(Me)
        Private ReadOnly m_Marker As New MarkerOperations(Me)
        Private ReadOnly m_File As New FileOperations(Me)
        Private ReadOnly m_Workstation As New WorkstationOperations(Me)
        Private ReadOnly m_Whiteboard As New WhiteboardOperations(Me)

        Public Sub New()
            m_Interface = New ClientInterface(Me)
            m_Common = New CommonOperations(Me)
        End Sub

        ''' <summary>Events are raised on the thread that calls this (the owner form's).</summary>
        Public Sub Initialize(ByVal a_pOwner As Object)
            ClientEvents.Context = SynchronizationContext.Current
        End Sub

        Public ReadOnly Property [Interface] As ClientInterface
            Get
                Return m_Interface
            End Get
        End Property

        Public ReadOnly Property CommonOperations As CommonOperations
            Get
                Return m_Common
            End Get
        End Property

        Public ReadOnly Property ScreenOperations As ScreenOperations
            Get
                Return m_Screen
            End Get
        End Property

        Public ReadOnly Property AudioOperations As AudioOperations
            Get
                Return m_Audio
            End Get
        End Property

        Public ReadOnly Property MixerOperations As MixerOperations
            Get
                Return m_Mixer
            End Get
        End Property

        Public ReadOnly Property PlayerOperations As OperationInterfaces.IPlayerOperations
            Get
                Return m_Player
            End Get
        End Property

        Public ReadOnly Property StreamerOperations As StreamerOperations
            Get
                Return m_Streamer
            End Get
        End Property

        Public ReadOnly Property MarkerOperations As MarkerOperations
            Get
                Return m_Marker
            End Get
        End Property

        Public ReadOnly Property FileOperations As FileOperations
            Get
                Return m_File
            End Get
        End Property

        Public ReadOnly Property WorkstationOperations As WorkstationOperations
            Get
                Return m_Workstation
            End Get
        End Property

        Public ReadOnly Property WhiteboardOperations As WhiteboardOperations
            Get
                Return m_Whiteboard
            End Get
        End Property

        ''' <summary>This client's own user, once connected.</summary>
        Friend OwnUser As User

        ''' <summary>Every item below a_pTarget that a state set with a_pBag reaches, a_pTarget first.</summary>
        Friend Function Reach(ByVal a_pRoom As ClassRoom, ByVal a_pTarget As Item, ByVal a_pBag As PropertyBag) As List(Of Item)
            Dim items As New List(Of Item) From {a_pTarget}
            If TypeOf a_pTarget Is ClassRoom Then
                If a_pBag.SessionsInherit Then items.AddRange(DirectCast(a_pTarget, ClassRoom).Sessions)
                If a_pBag.Inherit Then items.AddRange(DirectCast(a_pTarget, ClassRoom).Users)
            ElseIf TypeOf a_pTarget Is Session AndAlso a_pBag.Inherit Then
                items.AddRange(DirectCast(a_pTarget, Session).Users)
            End If
            Return items
        End Function

        ''' <summary>Sets a state on a_pItem and tells the hooked handlers.</summary>
        Friend Sub SetState(ByVal a_pRoom As ClassRoom, ByVal a_pItem As Item, ByVal a_strPath As String, ByVal a_pValue As Object, ByVal a_Operation As StateOperation)
            Dim node As StateNode = a_pItem.State.Find(a_strPath, True)
            node.Value = a_pValue
            ClientEvents.StateChanged(a_pRoom, a_pItem, a_strPath, node, a_Operation)
        End Sub

        ''' <summary>Removes a state from a_pItem and tells the hooked handlers; False if it was not there.</summary>
        Friend Function RemoveState(ByVal a_pRoom As ClassRoom, ByVal a_pItem As Item, ByVal a_strPath As String, ByVal a_Operation As StateOperation) As Boolean
            Dim node As StateNode = a_pItem.State.Remove(a_strPath)
            If TypeOf a_pItem Is User Then DirectCast(a_pItem, User).HandedDown.Remove(a_strPath)
            If node Is Nothing Then Return False
            ClientEvents.StateChanged(a_pRoom, a_pItem, a_strPath, node, a_Operation)
            Return True
        End Function

        ''' <summary>
        ''' Records a request as the state a_strPath/a_strName on a_pItem, the bag's values below it,
        ''' with a_Operation for the handlers. The name is one part, even when it holds a separator.
        ''' </summary>
        Friend Sub Record(ByVal a_pRoom As ClassRoom, ByVal a_pItem As Item, ByVal a_strPath As String, ByVal a_strName As String, ByVal a_pValue As Object, ByVal a_pBag As PropertyBag, ByVal a_Operation As StateOperation)
            Dim node As StateNode = a_pItem.State.Find(a_strPath, True).Child(a_strName, True)
            node.Value = a_pValue
            If a_pBag IsNot Nothing Then
                For Each sName As String In a_pBag.Names
                    node.Find(sName, True).Value = a_pBag.GetProperty(sName)
                Next
            End If
            ClientEvents.StateChanged(a_pRoom, a_pItem, a_strPath & Names._Separator & a_strName, node, a_Operation, a_strName)
        End Sub

        ''' <summary>Removes a request recorded by Record; False if it was not there.</summary>
        Friend Function Unrecord(ByVal a_pRoom As ClassRoom, ByVal a_pItem As Item, ByVal a_strPath As String, ByVal a_strName As String, ByVal a_Operation As StateOperation) As Boolean
            Dim parent As StateNode = a_pItem.State.Find(a_strPath, False)
            Dim node As StateNode = If(parent Is Nothing, Nothing, parent.Child(a_strName, False))
            If node Is Nothing Then Return False
            parent.Children.Remove(node)
            ClientEvents.StateChanged(a_pRoom, a_pItem, a_strPath & Names._Separator & a_strName, node, a_Operation, a_strName)
            Return True
        End Function

        ''' <summary>The student users that a request to a_pItem reaches.</summary>
        Friend Function Students(ByVal a_pItem As Item) As List(Of User)
            Dim users As List(Of User)
            If TypeOf a_pItem Is ClassRoom Then
                users = DirectCast(a_pItem, ClassRoom).Users
            ElseIf TypeOf a_pItem Is Session Then
                users = DirectCast(a_pItem, Session).Users
            Else
                users = New List(Of User) From {DirectCast(a_pItem, User)}
            End If
            Return users.FindAll(Function(u) u.Type = UserType.Student)
        End Function

    End Class

    ''' <summary>The server's side: its classrooms and the workstations it knows.</summary>
    Friend Class ServerState

        Friend Const MAJOR As Integer = 3
        Friend Const MINOR As Integer = 1

        Friend ReadOnly Rooms As New List(Of ClassRoom)
        Friend Corridor As ClassRoom
        ''' <summary>The video streamer servers that answer: address to server name.</summary>
        Friend ReadOnly Streamers As New Dictionary(Of String, String)
        ''' <summary>The streamer servers the client asked to hear about, by address.</summary>
        Friend ReadOnly WatchedStreamers As New List(Of String)

        Friend Function Room(ByVal a_strName As String, ByVal a_bCreate As Boolean) As ClassRoom
            Dim found As ClassRoom = Rooms.Find(Function(r) r.Name = a_strName)
            If found Is Nothing AndAlso a_bCreate Then
                found = New ClassRoom(a_strName)
                Rooms.Add(found)
            End If
            Return found
        End Function

        ''' <summary>A user as the state manager publishes it: its STM version and program postfix.</summary>
        Friend Function NewUser(ByVal a_Type As UserType, ByVal a_iWsId As Integer, ByVal a_strDomain As String, ByVal a_Info As UserInfo, ByVal a_strPostfix As String) As User
            Dim u As New User(a_Type, a_iWsId, a_strDomain, a_Info)
            u.State.Find(Names.STM.Version.Major._Path, True).Value = MAJOR
            u.State.Find(Names.STM.Version.Minor._Path, True).Value = MINOR
            u.State.Find(Names.STM.Version.Build._Path, True).Value = 0
            u.State.Find(Names.STM.Version.dotNetFramework._Path, True).Value = Environment.Version
            u.State.Find(Names.STM._Postfix, True).Value = a_strPostfix
            Return u
        End Function

        ''' <summary>
        ''' Reads STM.ini beside the program: "corridor=NAME" names the room that every tutor joins,
        ''' each "student=number;domain;computer;login;IP;MAC" line is a student workstation
        ''' that is connected to it and each "streamer=address;name" line a video streamer server
        ''' that answers. Lines starting with # are comments.
        ''' </summary>
        Friend Sub Load()
            If Corridor IsNot Nothing Then Return
            Dim sFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "STM.ini")
            If Not IO.File.Exists(sFile) Then Return
            For Each sLine As String In IO.File.ReadAllLines(sFile)
                Dim iEq As Integer = sLine.IndexOf("="c)
                If sLine.StartsWith("#") OrElse iEq < 0 Then Continue For
                Dim sValue As String = sLine.Substring(iEq + 1).Trim
                Select Case sLine.Substring(0, iEq).Trim.ToLowerInvariant
                    Case "corridor"
                        Corridor = Room(sValue, True)
                    Case "student"
                        Dim f As String() = sValue.Split(";"c)
                        If f.Length < 6 Then Continue For
                        Dim info As New UserInfo With {.ComputerName = f(2), .DnsName = f(2), .UserName = f(3), .IP = f(4), .MAC = f(5)}
                        If Corridor IsNot Nothing Then Corridor.Users.Add(NewUser(UserType.Student, CInt(f(0)), f(1), info, "STUDY_STUDENT"))
                    Case "streamer"
                        Dim f As String() = sValue.Split(";"c)
                        If f.Length >= 2 Then Streamers(f(0)) = f(1)
                End Select
            Next
        End Sub

    End Class

    Friend Class VersionInfo
        Implements IVersionInfo

        Public ReadOnly Property Major As Integer Implements IVersionInfo.Major
            Get
                Return ServerState.MAJOR
            End Get
        End Property

        Public ReadOnly Property Minor As Integer Implements IVersionInfo.Minor
            Get
                Return ServerState.MINOR
            End Get
        End Property
    End Class

    ''' <summary>The client's connection: connect, log in, who am I, and the state manager's events.</summary>
    Public Class ClientInterface

        Private ReadOnly m_STM As StateManager
        Private m_strServer As String

        Friend Sub New(ByVal a_pSTM As StateManager)
            m_STM = a_pSTM
        End Sub

        Public ReadOnly Property Events As IStateManagerEvents
            Get
                Return m_STM.ClientEvents
            End Get
        End Property

        Public ReadOnly Property Version As IVersionInfo
            Get
                Return New VersionInfo
            End Get
        End Property

        ''' <summary>The name of the server connected to.</summary>
        Public ReadOnly Property CrossroadName As String
            Get
                Return m_strServer
            End Get
        End Property

        Public ReadOnly Property ClassRoomListInterface As IClassRoomList
            Get
                Return New ClassRoomList(m_STM.Server.Rooms)
            End Get
        End Property

        ''' <summary>
        ''' Connects as a_Type and logs in. The answers follow as events: connected, the server's
        ''' version, then logging in, logged in and login done.
        ''' </summary>
        Public Function Connect(ByVal a_Type As UserType, ByVal a_strServer As String, ByVal a_strPostfix As String) As Boolean
            Dim ev As ClientEvents = m_STM.ClientEvents
            Dim bReconnected As Boolean = m_STM.OwnUser IsNot Nothing
            m_strServer = a_strServer
            m_STM.Server.Load()
            If Not bReconnected Then
                Dim info As New UserInfo With {.ComputerName = Environment.MachineName, .DnsName = Environment.MachineName, .UserName = Environment.UserName, .IP = "127.0.0.1"}
                m_STM.OwnUser = m_STM.Server.NewUser(a_Type, 0, Environment.UserDomainName, info, a_strPostfix)
            End If
            Dim pMe As User = m_STM.OwnUser
            ev.Post(Sub() ev.RaiseConnected(pMe, bReconnected))
            ev.Post(Sub() ev.RaiseServerVersion(New VersionInfo))
            ev.Post(Sub() ev.RaiseLoginStatus(LoginStatus.LOGGING_IN))
            ev.Post(Sub() ev.RaiseLoginStatus(LoginStatus.LOGGED_IN))
            ev.Post(Sub() ev.RaiseLoginStatus(LoginStatus.LOGIN_DONE))
            Return True
        End Function

        Public Function WhoAmI(ByRef a_pMe As IUser) As Boolean
            a_pMe = m_STM.OwnUser
            Return a_pMe IsNot Nothing
        End Function

        ''' <summary>Leaves every classroom; the disconnection is told by eventDisconnected.</summary>
        Public Sub Disconnect()
            LeaveAll()
            Dim ev As ClientEvents = m_STM.ClientEvents
            ev.Post(Sub() ev.RaiseDisconnected())
        End Sub

        ''' <summary>Leaves every classroom and raises no more events.</summary>
        Public Sub Shutdown()
            LeaveAll()
            m_STM.ClientEvents.Shutdown()
        End Sub

        Private Sub LeaveAll()
            For Each r As ClassRoom In m_STM.Server.Rooms
                r.Users.Remove(m_STM.OwnUser)
                For Each s As Session In r.Sessions
                    s.Users.Remove(m_STM.OwnUser)
                Next
            Next
        End Sub

    End Class

    Friend Class ClassRoomList
        Implements IClassRoomList

        Private ReadOnly m_Rooms As List(Of ClassRoom)

        Friend Sub New(ByVal a_Rooms As List(Of ClassRoom))
            m_Rooms = a_Rooms
        End Sub

        Public ReadOnly Property Count As Integer Implements IClassRoomList.Count
            Get
                Return m_Rooms.Count
            End Get
        End Property

        Public Function GetClassRoomInterface(ByVal a_iIndex As Integer) As IClassRoom Implements IClassRoomList.GetClassRoomInterface
            Return m_Rooms(a_iIndex)
        End Function

        Public Function GetClassRoomInterface(ByVal a_strName As String) As IClassRoom Implements IClassRoomList.GetClassRoomInterface
            Return m_Rooms.Find(Function(r) r.Name = a_strName)
        End Function
    End Class

End Namespace
