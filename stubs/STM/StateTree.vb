' Stand-in for the state manager server's data: the classrooms, their sessions and users, and the
' tree of named states that each of them holds, kept in memory in this process.
Imports STM.Enums
Imports STM.Objects

Namespace STM

    ''' <summary>One named state; its children are the states below it in the path.</summary>
    Friend Class StateNode
        Implements IStateList

        Private ReadOnly m_Name As String
        Friend Value As Object
        Friend ReadOnly Children As New List(Of StateNode)

        Friend Sub New(ByVal a_strName As String)
            m_Name = a_strName
        End Sub

        ''' <summary>The child called a_strName, made when a_bCreate is set and it is missing.</summary>
        Friend Function Child(ByVal a_strName As String, ByVal a_bCreate As Boolean) As StateNode
            For Each node As StateNode In Children
                If node.m_Name = a_strName Then Return node
            Next
            If Not a_bCreate Then Return Nothing
            Dim created As New StateNode(a_strName)
            Children.Add(created)
            Return created
        End Function

        ''' <summary>The state at a_strPath below this one.</summary>
        Friend Function Find(ByVal a_strPath As String, ByVal a_bCreate As Boolean) As StateNode
            Dim node As StateNode = Me
            For Each part As String In a_strPath.Split(Names._Separator(0))
                node = node.Child(part, a_bCreate)
                If node Is Nothing Then Return Nothing
            Next
            Return node
        End Function

        ''' <summary>Takes the state at a_strPath, with the states below it, out of the tree.</summary>
        Friend Function Remove(ByVal a_strPath As String) As StateNode
            Dim iLast As Integer = a_strPath.LastIndexOf(Names._Separator)
            Dim parent As StateNode = If(iLast < 0, Me, Find(a_strPath.Substring(0, iLast), False))
            If parent Is Nothing Then Return Nothing
            Dim node As StateNode = parent.Child(a_strPath.Substring(iLast + 1), False)
            If node IsNot Nothing Then parent.Children.Remove(node)
            Return node
        End Function

        Public ReadOnly Property Type As String Implements IStateList.Type
            Get
                Return m_Name
            End Get
        End Property

        Private ReadOnly Property IProperty_Value As Object Implements IProperty.Value
            Get
                Return Value
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements IStateList.Count
            Get
                Return Children.Count
            End Get
        End Property

        Public Function GetStateListInterface(ByVal a_iIndex As Integer) As IStateList Implements IStateList.GetStateListInterface
            Return Children(a_iIndex)
        End Function

        Public Function GetStateListInterface(ByVal a_strPath As String) As IStateList Implements IStateList.GetStateListInterface
            Return Find(a_strPath, False)
        End Function

        Public Function GetStateInterface(ByVal a_strPath As String) As IStateList Implements IStateList.GetStateInterface
            Return Find(a_strPath, False)
        End Function

        Public Function GetProperty(ByVal a_strPath As String) As Object Implements IStateList.GetProperty
            Dim node As StateNode = Find(a_strPath, False)
            Return If(node Is Nothing, Nothing, node.Value)
        End Function

        Public Function GetProperty(ByVal a_strPath As String, ByRef a_pValue As Object) As Boolean Implements IStateList.GetProperty
            Dim node As StateNode = Find(a_strPath, False)
            If node Is Nothing Then Return False
            a_pValue = node.Value
            Return True
        End Function
    End Class

    ''' <summary>A classroom, session or user: whatever holds states.</summary>
    Friend MustInherit Class Item
        Implements IItem, IStateListOwner

        Friend ReadOnly State As New StateNode("")

        Public ReadOnly Property StateListInterface As IStateList Implements IStateListOwner.StateListInterface
            Get
                Return State
            End Get
        End Property
    End Class

    Friend Class UserList
        Implements IUserList

        Private ReadOnly m_Users As List(Of User)

        Friend Sub New(ByVal a_Users As List(Of User))
            m_Users = a_Users
        End Sub

        Public ReadOnly Property Count As Integer Implements IUserList.Count
            Get
                Return m_Users.Count
            End Get
        End Property

        Public Function GetUserInterface(ByVal a_iIndex As Integer) As IUser Implements IUserList.GetUserInterface
            Return m_Users(a_iIndex)
        End Function

        Public Function Clone() As IUserList Implements IUserList.Clone
            Return New UserList(New List(Of User)(m_Users))
        End Function
    End Class

    Friend Class User
        Inherits Item
        Implements IUser

        Private ReadOnly m_Type As UserType
        Private ReadOnly m_iWsId As Integer
        Private ReadOnly m_strDomain As String
        Private ReadOnly m_Info As UserInfo
        ''' <summary>The states, by path, that this user holds because a session or classroom handed them down, with that giver.</summary>
        Friend ReadOnly HandedDown As New Dictionary(Of String, Item)

        Friend Sub New(ByVal a_Type As UserType, ByVal a_iWsId As Integer, ByVal a_strDomain As String, ByVal a_Info As UserInfo)
            m_Type = a_Type
            m_iWsId = a_iWsId
            m_strDomain = a_strDomain
            m_Info = a_Info
        End Sub

        Public ReadOnly Property Type As UserType Implements IUser.Type
            Get
                Return m_Type
            End Get
        End Property

        Public ReadOnly Property WsId As Integer Implements IUser.WsId
            Get
                Return m_iWsId
            End Get
        End Property

        Public ReadOnly Property Domain As String Implements IUser.Domain
            Get
                Return m_strDomain
            End Get
        End Property

        Public ReadOnly Property Info As UserInfo Implements IUser.Info
            Get
                Return m_Info
            End Get
        End Property

        Public ReadOnly Property Parent As IItem Implements IUser.Parent
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return String.Format("User {0}:{1} ({2})", m_strDomain, m_iWsId, m_Info.ComputerName)
        End Function
    End Class

    Friend Class Session
        Inherits Item
        Implements ISession

        Private ReadOnly m_strId As String
        Friend ReadOnly SessionType As SessionType
        Friend ReadOnly Users As New List(Of User)

        Friend Sub New(ByVal a_strId As String, ByVal a_Type As SessionType)
            m_strId = a_strId
            SessionType = a_Type
        End Sub

        Public ReadOnly Property SessionId As String Implements ISession.SessionId
            Get
                Return m_strId
            End Get
        End Property

        Public ReadOnly Property UserListInterface As IUserList Implements ISession.UserListInterface
            Get
                Return New UserList(Users)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "Session " & m_strId
        End Function
    End Class

    Friend Class ClassRoom
        Inherits Item
        Implements IClassRoom, ISessionList

        Private ReadOnly m_strName As String
        Friend ReadOnly Sessions As New List(Of Session)
        Friend ReadOnly Users As New List(Of User)

        Friend Sub New(ByVal a_strName As String)
            m_strName = a_strName
        End Sub

        Public ReadOnly Property Name As String Implements IClassRoom.Name
            Get
                Return m_strName
            End Get
        End Property

        Public ReadOnly Property UserListInterface As IUserList Implements IClassRoom.UserListInterface
            Get
                Return New UserList(Users)
            End Get
        End Property

        Public ReadOnly Property SessionListInterface As ISessionList Implements ISessionListOwner.SessionListInterface
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property SessionCount As Integer Implements ISessionList.Count
            Get
                Return Sessions.Count
            End Get
        End Property

        Public Function GetSessionInterface(ByVal a_iIndex As Integer) As ISession Implements ISessionList.GetSessionInterface
            Return Sessions(a_iIndex)
        End Function

        Public Function GetSessionInterface(ByVal a_strSessionId As String) As ISession Implements ISessionList.GetSessionInterface
            Return Sessions.Find(Function(s) s.SessionId = a_strSessionId)
        End Function

        ''' <summary>The sessions of this classroom that a_pUser is in.</summary>
        Friend Function SessionsOf(ByVal a_pUser As User) As List(Of Session)
            Return Sessions.FindAll(Function(s) s.Users.Contains(a_pUser))
        End Function

        Public Overrides Function ToString() As String
            Return "ClassRoom " & m_strName
        End Function
    End Class

End Namespace
