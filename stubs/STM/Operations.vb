' Stand-in for the state manager's operations (StateManager.CommonOperations, ScreenOperations,
' AudioOperations, ...). Classroom, session and state requests change the in-memory tree; device
' and workstation requests are recorded as states on their target and answered with the events a
' client waits for, with no device work. Every licence request is refused.
Imports System.IO
Imports STM.Enums
Imports STM.Events
Imports STM.Objects
Imports Pridelio.Licensing.ServerClientCommon

Namespace STM

    ''' <summary>What every operation set shares: the state manager and its events.</summary>
    Public MustInherit Class Operations
        Friend ReadOnly Manager As StateManager

        Friend Sub New(ByVal a_pSTM As StateManager)
            Manager = a_pSTM
        End Sub

        Friend ReadOnly Property Ev As ClientEvents
            Get
                Return Manager.ClientEvents
            End Get
        End Property
    End Class

    Public Class CommonOperations
        Inherits Operations

        ''' <summary>The state a joining tutor is published with until it claims the classroom.</summary>
        Friend Const USER_TYPE As String = "user_type"

        Friend Sub New(ByVal a_pSTM As StateManager)
            MyBase.New(a_pSTM)
        End Sub

        Public ReadOnly Property Events As ICommonEvents
            Get
                Return Ev
            End Get
        End Property

        ''' <summary>
        ''' Joins this client to the classroom a_strName, made if missing, with the states of
        ''' a_pProperties; a tutor joins the corridor too. Events: the corridor and the classroom
        ''' created, then this user joined the classroom, then the corridor.
        ''' </summary>
        Public Function JoinClassRoom(ByVal a_strName As String, ByVal a_pProperties As PropertyBag) As Boolean
            Dim pMe As User = Manager.OwnUser
            If pMe Is Nothing OrElse String.IsNullOrEmpty(a_strName) Then Return False
            For Each sName As String In a_pProperties.Names
                Dim value As Object = a_pProperties.GetProperty(sName)
                If sName = USER_TYPE AndAlso value IsNot Nothing AndAlso CInt(value) = UserType.Tutor Then value = UserType.TutorCandidate
                pMe.State.Find(sName, True).Value = value
            Next
            Dim room As ClassRoom = Manager.Server.Room(a_strName, True)
            Dim rooms As New List(Of ClassRoom)
            If Manager.Server.Corridor IsNot Nothing AndAlso pMe.Type = UserType.Tutor Then rooms.Add(Manager.Server.Corridor)
            If Not rooms.Contains(room) Then rooms.Add(room)
            For Each r As ClassRoom In rooms
                Ev.Post(Sub() Ev.RaiseClassRoomChanged(r, StateOperation.CREATE_CLASSROOM))
            Next
            rooms.Reverse()
            For Each r As ClassRoom In rooms
                If Not r.Users.Contains(pMe) Then r.Users.Add(pMe)
                Ev.Post(Sub() Ev.RaiseClassRoomUserChanged(r, pMe, StateOperation.state_JOINED))
            Next
            Return True
        End Function

        ''' <summary>Removes a classroom; its students go back to the corridor.</summary>
        Public Function DeleteClassRoom(ByVal a_pClassRoom As IClassRoom) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            If room Is Nothing OrElse room Is Manager.Server.Corridor Then Return False
            Manager.Server.Rooms.Remove(room)
            If Manager.Server.Corridor IsNot Nothing Then
                Manager.Server.Corridor.Users.AddRange(room.Users.FindAll(Function(u) u.Type = UserType.Student))
            End If
            Ev.Post(Sub() Ev.RaiseClassRoomChanged(room, StateOperation.Delete))
            Return True
        End Function

        ''' <summary>The student workstation's own state: False while it waits in the corridor where a tutor sent it.</summary>
        Friend Const SELECTABLE As String = "classroom/selectable"

        ''' <summary>
        ''' Moves a user from one classroom to another: it leaves a_pFrom, then joins a_pTo. A student
        ''' sent from a classroom to the corridor marks itself not selectable, so that no tutor takes
        ''' it back by itself; taken from the corridor into a classroom, it is selectable again.
        ''' </summary>
        Public Function ChangeClassRoom(ByVal a_pUser As IUser, ByVal a_pFrom As IClassRoom, ByVal a_pTo As IClassRoom) As Boolean
            Dim user As User = TryCast(a_pUser, User)
            Dim roomFrom As ClassRoom = TryCast(a_pFrom, ClassRoom)
            Dim roomTo As ClassRoom = TryCast(a_pTo, ClassRoom)
            If user Is Nothing OrElse roomFrom Is Nothing OrElse roomTo Is Nothing OrElse Not roomFrom.Users.Contains(user) Then Return False
            For Each s As Session In roomFrom.SessionsOf(user)
                s.Users.Remove(user)
            Next
            roomFrom.Users.Remove(user)
            If roomTo Is Manager.Server.Corridor AndAlso user.Type = UserType.Student Then
                user.State.Find(SELECTABLE, True).Value = False
            ElseIf roomFrom Is Manager.Server.Corridor Then
                user.State.Remove(SELECTABLE)
            End If
            Ev.Post(Sub() Ev.RaiseClassRoomUserChanged(roomFrom, user, StateOperation.state_LEFT))
            If Not roomTo.Users.Contains(user) Then roomTo.Users.Add(user)
            Ev.Post(Sub() Ev.RaiseClassRoomUserChanged(roomTo, user, StateOperation.state_JOINED))
            Return True
        End Function

        Public Function CreateSession(ByVal a_pClassRoom As IClassRoom, ByVal a_strSessionId As String, ByVal a_Type As SessionType) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            If room Is Nothing Then Return False
            If room.GetSessionInterface(a_strSessionId) IsNot Nothing Then Return True
            Dim ses As New Session(a_strSessionId, a_Type)
            room.Sessions.Add(ses)
            Ev.Post(Sub() Ev.RaiseClassRoomSessionChanged(room, ses, StateOperation.Create))
            Return True
        End Function

        Public Function DeleteSession(ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim ses As Session = TryCast(a_pSession, Session)
            If room Is Nothing OrElse Not room.Sessions.Remove(ses) Then Return False
            Ev.Post(Sub() Ev.RaiseClassRoomSessionChanged(room, ses, StateOperation.Delete))
            Return True
        End Function

        ''' <summary>
        ''' Puts a user into a session. With a_bForceInitialInherit the user takes the session's
        ''' states at once, as if they had been set with Inherit.
        ''' </summary>
        Public Function AddUserToSession(ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_pUser As IUser, Optional ByVal a_bForceInitialInherit As Boolean = False) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim ses As Session = TryCast(a_pSession, Session)
            Dim user As User = TryCast(a_pUser, User)
            If room Is Nothing OrElse ses Is Nothing OrElse user Is Nothing Then Return False
            If Not ses.Users.Contains(user) Then ses.Users.Add(user)
            If a_bForceInitialInherit Then
                For Each sPath As String In Leaves(ses.State, "")
                    Manager.SetState(room, user, sPath, ses.State.GetProperty(sPath), StateOperation.Set)
                    user.HandedDown(sPath) = ses
                Next
            End If
            Ev.Post(Sub() Ev.RaiseSessionUserChanged(room, ses, user, StateOperation.state_JOINED))
            Return True
        End Function

        ''' <summary>
        ''' Takes a user out of a session. With a_bForceInherit the user also loses the states that
        ''' the session holds.
        ''' </summary>
        Public Function RemoveUserFromSession(ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_pUser As IUser, Optional ByVal a_bForceInherit As Boolean = False) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim ses As Session = TryCast(a_pSession, Session)
            Dim user As User = TryCast(a_pUser, User)
            If room Is Nothing OrElse ses Is Nothing OrElse Not ses.Users.Remove(user) Then Return False
            If a_bForceInherit Then
                For Each sPath As String In Leaves(ses.State, "")
                    Manager.RemoveState(room, user, sPath, StateOperation.Delete)
                Next
            End If
            Ev.Post(Sub() Ev.RaiseSessionUserChanged(room, ses, user, StateOperation.state_LEFT))
            Return True
        End Function

        ''' <summary>The paths of the states below a_pNode that hold no other states.</summary>
        Private Shared Function Leaves(ByVal a_pNode As StateNode, ByVal a_strPath As String) As List(Of String)
            Dim paths As New List(Of String)
            For Each child As StateNode In a_pNode.Children
                Dim sPath As String = If(a_strPath.Length = 0, child.Type, a_strPath & Names._Separator & child.Type)
                If child.Children.Count = 0 Then paths.Add(sPath) Else paths.AddRange(Leaves(child, sPath))
            Next
            Return paths
        End Function

        ''' <summary>Sets the bag's states on the target and, by the bag's flags, on its sessions and users.</summary>
        Public Function SetState(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_pProperties As PropertyBag) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing OrElse a_pProperties Is Nothing Then Return False
            For Each it As Item In Manager.Reach(room, target, a_pProperties)
                For Each sName As String In a_pProperties.Names
                    Manager.SetState(room, it, sName, a_pProperties.GetProperty(sName), StateOperation.Set)
                    If TypeOf it Is User Then DirectCast(it, User).HandedDown(sName) = If(it Is target, Nothing, target)
                    Workstation(it, sName, True)
                    Collect(room, it, sName, a_pProperties.GetProperty(sName))
                    PlayerFile(room, it, sName, a_pProperties.GetProperty(sName))
                Next
            Next
            Return True
        End Function

        ''' <summary>Removes the bag's states (by name) from the target and, by the bag's flags, its sessions and users.</summary>
        Public Function RemoveState(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_pProperties As PropertyBag) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing OrElse a_pProperties Is Nothing Then Return False
            For Each it As Item In Manager.Reach(room, target, a_pProperties)
                For Each sName As String In a_pProperties.Names
                    If Manager.RemoveState(room, it, sName, StateOperation.Delete) Then Workstation(it, sName, False)
                    PlayerFile(room, it, sName, Nothing)
                Next
            Next
            ' A user holds a state that its session or classroom handed down only through it, so it goes with the giver's.
            For Each user As User In room.Users
                For Each sName As String In a_pProperties.Names
                    If user.HandedDown.ContainsKey(sName) AndAlso user.HandedDown(sName) Is target AndAlso Manager.RemoveState(room, user, sName, StateOperation.Delete) Then Workstation(user, sName, False)
                Next
            Next
            Return True
        End Function

        ''' <summary>
        ''' A student workstation's answer to a screen state: asked to transfer its screen it tells
        ''' its screen size (this machine's, where the simulated workstations run); told to stop
        ''' sending thumbnails, its thumbnails stop.
        ''' </summary>
        Private Sub Workstation(ByVal a_pItem As Item, ByVal a_strPath As String, ByVal a_bSet As Boolean)
            Dim user As User = TryCast(a_pItem, User)
            If user Is Nothing OrElse user.Type <> UserType.Student Then Return
            If a_bSet AndAlso a_strPath = Names.Screen.Transfer._Path Then
                Dim size As System.Drawing.Rectangle = System.Windows.Forms.Screen.PrimaryScreen.Bounds
                Ev.Post(Sub() Ev.RaiseRemoteControlScreenSize(user, size.Width, size.Height))
            ElseIf Not a_bSet AndAlso a_strPath = Names.Screen.Thumbnail.Send._Path Then
                Ev.Post(Sub() Ev.RaiseThumbnailReceiveStop(user))
            End If
        End Sub

        ''' <summary>
        ''' A student player's answer to the tutor's collect command (player/collect/command 1,
        ''' Collect): its player records nothing, so its status (player/collect/status) becomes 6,
        ''' nothing to collect.
        ''' </summary>
        Private Sub Collect(ByVal a_pRoom As ClassRoom, ByVal a_pItem As Item, ByVal a_strPath As String, ByVal a_pValue As Object)
            Dim user As User = TryCast(a_pItem, User)
            If user Is Nothing OrElse user.Type <> UserType.Student OrElse a_strPath <> "player/collect/command" OrElse Not Equals(a_pValue, 1) Then Return
            Manager.SetState(a_pRoom, user, "player/collect/status", 6, StateOperation.Set)
        End Sub

        ''' <summary>
        ''' The student players' answer to a file opened to them (player/file/fileinfo on their
        ''' session or on themselves): each opens it and stands paused at its start (player/file/state
        ''' EVENT_PAUSED); when the file is taken away, the file is closed (File_Closed).
        ''' </summary>
        Private Sub PlayerFile(ByVal a_pRoom As ClassRoom, ByVal a_pItem As Item, ByVal a_strPath As String, ByVal a_pValue As Object)
            If a_strPath <> "player/file/fileinfo" OrElse TypeOf a_pItem Is ClassRoom Then Return
            For Each user As User In Manager.Students(a_pItem)
                If a_pValue Is Nothing Then
                    Manager.SetState(a_pRoom, user, "player/file/state", CInt(NCommon.TEventCallback.File_Closed), StateOperation.Set)
                Else
                    Manager.SetState(a_pRoom, user, a_strPath, a_pValue, StateOperation.Set)
                    Manager.SetState(a_pRoom, user, "player/file/state", CInt(NCommon.TEventCallback.EVENT_PAUSED), StateOperation.Set)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Hands an object (a chat message, for one) to the student workstations of the target.
        ''' Each keeps the last object of each kind it was handed, as its state Received/(type name).
        ''' </summary>
        Public Function SendObject(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_pObject As Object) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing OrElse a_pObject Is Nothing Then Return False
            For Each user As User In Manager.Students(target)
                Manager.Record(room, user, "Received", a_pObject.GetType().Name, a_pObject, Nothing, StateOperation.Set)
            Next
            Return True
        End Function

        ''' <summary>Asks for the licence a_strSWID. The licence service refuses it.</summary>
        Public Sub GetLicense(ByVal a_strSWID As String)
            Refuse(New LicenseReply With {.Action = Command.GetLicense})
        End Sub

        ''' <summary>Asks which licences the licence database holds. The licence service refuses it.</summary>
        Public Sub LicensesInDB()
            Refuse(New LicenseReply With {.Action = Command.ListAvailableSwids})
        End Sub

        ''' <summary>Asks how many seats of a_strSWID are free. The licence service refuses it: it has none.</summary>
        Public Sub QueryLicenseCount(ByVal a_strSWID As String)
            Dim reply As New LicenseReply With {.Action = Command.ListAvailableSeats}
            reply.AvailableSWIDs.Add(New Pridelio.Licensing.SwidResult With {.SWID = a_strSWID})
            Refuse(reply)
        End Sub

        ''' <summary>The licence service's answer to every request: no licence.</summary>
        Private Sub Refuse(ByVal reply As LicenseReply)
            reply.Result = Result.NoLicense
            Ev.Post(Sub() Ev.RaiseLicense(reply))
        End Sub

    End Class

    Public Class ScreenOperations
        Inherits Operations

        Friend Sub New(ByVal a_pSTM As StateManager)
            MyBase.New(a_pSTM)
        End Sub

        Public ReadOnly Property Events As IScreenEvents
            Get
                Return Ev
            End Get
        End Property
    End Class

    Public Class AudioOperations
        Inherits Operations

        Friend Sub New(ByVal a_pSTM As StateManager)
            MyBase.New(a_pSTM)
        End Sub

        Public ReadOnly Property Events As IAudioEvents
            Get
                Return Ev
            End Get
        End Property

        ''' <summary>Milliseconds between audio level events. There is no audio device, so none come.</summary>
        Public Property AudioLevelInterval As Integer

        ''' <summary>Starts the session's audio: the bag's values are recorded under Audio on it.</summary>
        Public Function StartAudio(ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession, ByVal a_pProperties As PropertyBag) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim ses As Session = TryCast(a_pSession, Session)
            If room Is Nothing OrElse ses Is Nothing Then Return False
            For Each it As Item In Manager.Reach(room, ses, a_pProperties)
                For Each sName As String In a_pProperties.Names
                    Manager.SetState(room, it, Names.Concat(Names.Audio._Path, sName), a_pProperties.GetProperty(sName), StateOperation.Start)
                Next
            Next
            Return True
        End Function

        Public Function EndAudio(ByVal a_pClassRoom As IClassRoom, ByVal a_pSession As ISession) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim ses As Session = TryCast(a_pSession, Session)
            If room Is Nothing OrElse ses Is Nothing Then Return False
            For Each it As Item In Manager.Reach(room, ses, New PropertyBag With {.Inherit = True})
                Dim audio As StateNode = it.State.Find(Names.Audio._Path, False)
                If audio Is Nothing Then Continue For
                For Each child As StateNode In audio.Children.ToArray
                    Manager.RemoveState(room, it, Names.Concat(Names.Audio._Path, child.Type), StateOperation.Delete)
                Next
            Next
            Return True
        End Function
    End Class

    Public Class MixerOperations
        Inherits Operations

        Private m_strApplicationType As String = ""

        Friend Sub New(ByVal a_pSTM As StateManager)
            MyBase.New(a_pSTM)
        End Sub

        Public ReadOnly Property Events As IMixerEvents
            Get
                Return Ev
            End Get
        End Property

        ''' <summary>Which program the mixer serves, e.g. "TUTOR400".</summary>
        Public Sub SetApplicationType(ByVal a_strType As String)
            m_strApplicationType = a_strType
        End Sub

        ''' <summary>The sound devices associated to this workstation's lines: none, there are no devices.</summary>
        Public Function ExportDeviceAssociations() As String
            Return ""
        End Function
    End Class

    Public Class StreamerOperations
        Inherits Operations

        Private m_strConfigFilePath As String = ""
        Private m_iLocalCardId As Integer

        Friend Sub New(ByVal a_pSTM As StateManager)
            MyBase.New(a_pSTM)
        End Sub

        Public ReadOnly Property Events As IStreamerEvents
            Get
                Return Ev
            End Get
        End Property

        ''' <summary>Starts a stream to the target: recorded as its Streamer state, the stream's values below it.</summary>
        Public Function Start(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_pServer As Hashtable, ByVal a_pStream As Hashtable) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing Then Return False
            Dim node As StateNode = target.State.Find(Names.Streamer._Path, True)
            node.Children.Clear()
            For Each entry As DictionaryEntry In a_pStream
                node.Child(entry.Key.ToString, True).Value = entry.Value
            Next
            Manager.SetState(room, target, Names.Streamer._Path, True, StateOperation.Start)
            Return True
        End Function

        ''' <summary>Joins the target to a running stream; recorded as Start is.</summary>
        Public Function Join(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_pServer As Hashtable, ByVal a_pStream As Hashtable) As Boolean
            Return Start(a_pClassRoom, a_pTarget, a_pServer, a_pStream)
        End Function

        Public Function [Stop](ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing Then Return False
            Return Manager.RemoveState(room, target, Names.Streamer._Path, StateOperation.Delete)
        End Function

        ''' <summary>Watches the streamer server at a_strAddress; the watched servers are reported.</summary>
        Public Sub AddServer(ByVal a_strAddress As String, ByVal a_strUser As String, ByVal a_strPassword As String)
            If Not Manager.Server.WatchedStreamers.Contains(a_strAddress) Then Manager.Server.WatchedStreamers.Add(a_strAddress)
            GetServers()
        End Sub

        Public Sub RemoveServer(ByVal a_strAddress As String)
            Manager.Server.WatchedStreamers.Remove(a_strAddress)
        End Sub

        ''' <summary>
        ''' Reports each watched server by eventStreamerServersReceived. One listed in STM.ini answers:
        ''' alive, with its name and its two sources, live video and stored files, and no stream or
        ''' file yet. Any other gives no answer: it is reported not alive.
        ''' </summary>
        Public Sub GetServers()
            Dim servers As New List(Of CMCCommon.StreamerServer)
            For Each sAddress As String In Manager.Server.WatchedStreamers
                Dim server As New CMCCommon.StreamerServer
                Dim sName As String = sAddress
                Dim bAlive As Boolean = Manager.Server.Streamers.TryGetValue(sAddress, sName)
                server.Server(Streamer.Properties.ServerAddress) = sAddress
                server.Server(Streamer.Properties.ServerName) = If(bAlive, sName, sAddress)
                server.Server(Streamer.Properties.IsAlive) = bAlive
                server.Server(Streamer.Properties.IsConnected) = bAlive
                If bAlive Then server.Sources = {Streamer.HttpTexts.Values.Source.Live, Streamer.HttpTexts.Properties.File}
                servers.Add(server)
            Next
            ' The servers answer while the request is made, so the list is there when it returns.
            Ev.RaiseStreamerServersReceived(servers.ToArray())
        End Sub

        ''' <summary>Where this workstation's own streamer keeps its configuration.</summary>
        Public Sub SetLocalStreamerConfigFilePath(ByVal a_strPath As String)
            m_strConfigFilePath = a_strPath
        End Sub

        ''' <summary>Which video card this workstation's own streamer captures from.</summary>
        Public Sub ConfigureLocalStreamer(ByVal a_iCardId As Integer)
            m_iLocalCardId = a_iCardId
        End Sub
    End Class

    Public Class MarkerOperations
        Inherits Operations

        Private Const MARKER As String = "Marker"

        Friend Sub New(ByVal a_pSTM As StateManager)
            MyBase.New(a_pSTM)
        End Sub

        Public ReadOnly Property Events As IMarkerEvents
            Get
                Return Ev
            End Get
        End Property

        ''' <summary>Shows a_pSource's marker on the target: recorded as its Marker state.</summary>
        Public Function StartMarker(ByVal a_pClassRoom As IClassRoom, ByVal a_pSource As IUser, ByVal a_pTarget As IItem) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing Then Return False
            Manager.SetState(room, target, MARKER, a_pSource, StateOperation.Start)
            Return True
        End Function

        ''' <summary>Ends the marker on the target, which then tells that its marker is closed.</summary>
        Public Function EndMarker(ByVal a_pClassRoom As IClassRoom, ByVal a_pSource As IUser, ByVal a_pTarget As IItem) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing OrElse Not Manager.RemoveState(room, target, MARKER, StateOperation.Delete) Then Return False
            Ev.Post(Sub() Ev.RaiseMarkerClosed())
            Return True
        End Function
    End Class

    Public Class WhiteboardOperations
        Inherits Operations

        Friend Sub New(ByVal a_pSTM As StateManager)
            MyBase.New(a_pSTM)
        End Sub

        ''' <summary>Opens a whiteboard on the target: recorded as its Whiteboard state.</summary>
        Public Function Start(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing Then Return False
            Manager.SetState(room, target, Names.Whiteboard._Path, True, StateOperation.Start)
            Return True
        End Function

        ''' <summary>This client takes part in the target's whiteboard; False when none is open.</summary>
        Public Function Join(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem) As Boolean
            Dim target As Item = TryCast(a_pTarget, Item)
            Return target IsNot Nothing AndAlso target.State.Find(Names.Whiteboard._Path, False) IsNot Nothing
        End Function

        Public Function Leave(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem) As Boolean
            Return Join(a_pClassRoom, a_pTarget)
        End Function

        Public Function [Stop](ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing Then Return False
            Return Manager.RemoveState(room, target, Names.Whiteboard._Path, StateOperation.Delete)
        End Function
    End Class

    Public Class WorkstationOperations
        Inherits Operations

        Friend Sub New(ByVal a_pSTM As StateManager)
            MyBase.New(a_pSTM)
        End Sub

        Public ReadOnly Property Events As IWorkstationEvents
            Get
                Return Ev
            End Get
        End Property

        ''' <summary>Opens a document on the target: recorded below Workstation/Documents, named by the document.</summary>
        Public Function OpenDocument(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_strDocument As String, ByVal a_pProperties As PropertyBag) As Boolean
            Return Record(a_pClassRoom, a_pTarget, Names.Workstation.Documents._Path, a_strDocument, a_pProperties, StateOperation.Create)
        End Function

        Public Function CloseDocument(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_strDocument As String, ByVal a_pProperties As PropertyBag) As Boolean
            Return Unrecord(a_pClassRoom, a_pTarget, Names.Workstation.Documents._Path, a_strDocument, StateOperation.Remove)
        End Function

        ''' <summary>
        ''' Starts a program on the target: recorded below Workstation/Programs, named by the program,
        ''' with its arguments as ARGS.
        ''' </summary>
        Public Function ExecuteProgram(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_strProgram As String, ByVal a_pProperties As PropertyBag) As Boolean
            Dim bag As New PropertyBag
            For Each sName As String In a_pProperties.Names
                bag.SetProperty(sName, a_pProperties.GetProperty(sName))
            Next
            bag.SetProperty("ARGS", a_pProperties.GetProperty(CMCCommon.CMCCommonDefs.RROBJ_PRGCTRL_PROP_ARGUMENTS))
            Return Record(a_pClassRoom, a_pTarget, Names.Workstation.Programs._Path, a_strProgram, bag, StateOperation.Create)
        End Function

        Public Function EndProgram(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_strProgram As String, ByVal a_pProperties As PropertyBag) As Boolean
            Return Unrecord(a_pClassRoom, a_pTarget, Names.Workstation.Programs._Path, a_strProgram, StateOperation.Remove)
        End Function

        ''' <summary>Hands a file out to the target: recorded below Workstation/Handouts.</summary>
        Public Function Handout(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_strFile As String) As Boolean
            Return Record(a_pClassRoom, a_pTarget, Names.Workstation.Handouts._Path, a_strFile, Nothing, StateOperation.Set)
        End Function

        Public Function RemoveHandout(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_strFile As String) As Boolean
            Return Unrecord(a_pClassRoom, a_pTarget, Names.Workstation.Handouts._Path, a_strFile, StateOperation.Delete)
        End Function

        ''' <summary>
        ''' Asks the target's student workstations which applications they have open. Each answers
        ''' with the programs started on it, on its sessions or on the whole classroom.
        ''' </summary>
        Public Function GetOpenApplications(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing Then Return False
            For Each user As User In Manager.Students(target)
                Dim list As New CMCCommon.CMCApplicationList
                Dim sources As New List(Of Item) From {user, room}
                sources.AddRange(room.SessionsOf(user))
                For Each source As Item In sources
                    Dim programs As StateNode = source.State.Find(Names.Workstation.Programs._Path, False)
                    If programs Is Nothing Then Continue For
                    For Each program As StateNode In programs.Children
                        Dim sFile As String = Path.GetFileName(program.Type.Replace("\"c, "/"c))
                        If program.Children.Count > 0 AndAlso Not list.ContainsKey(sFile) Then list.Add(sFile, Path.GetFileNameWithoutExtension(sFile))
                    Next
                Next
                Dim pFrom As User = user
                Ev.Post(Sub() Ev.RaiseApplicationListReceived(pFrom, list))
            Next
            Return True
        End Function

        Private Function Record(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_strPath As String, ByVal a_strName As String, ByVal a_pProperties As PropertyBag, ByVal a_Operation As StateOperation) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing OrElse String.IsNullOrEmpty(a_strName) Then Return False
            Manager.Record(room, target, a_strPath, a_strName, a_strName, a_pProperties, a_Operation)
            Return True
        End Function

        Private Function Unrecord(ByVal a_pClassRoom As IClassRoom, ByVal a_pTarget As IItem, ByVal a_strPath As String, ByVal a_strName As String, ByVal a_Operation As StateOperation) As Boolean
            Dim room As ClassRoom = TryCast(a_pClassRoom, ClassRoom)
            Dim target As Item = TryCast(a_pTarget, Item)
            If room Is Nothing OrElse target Is Nothing Then Return False
            Return Manager.Unrecord(room, target, a_strPath, a_strName, a_Operation)
        End Function
    End Class

End Namespace
