' Stand-in for the state manager's STM.Objects: the classroom -> sessions -> users tree and the state
' lists that each of them owns, as the client sees them. The tree itself is kept in memory by
' StateManager.vb; nothing here talks to a network.
Imports STM.Enums

Namespace STM.Objects

    ''' <summary>Anything that states can be set on or requests sent to: a classroom, a session or a user.</summary>
    Public Interface IItem
    End Interface

    Public Interface IProperty
        ReadOnly Property Value As Object
    End Interface

    ''' <summary>
    ''' One node of a state tree. Its Type is the node's own name, its Value the state's value, and
    ''' its children are the states below it. Paths join names with Names._Separator.
    ''' </summary>
    Public Interface IStateList
        Inherits IProperty
        ReadOnly Property Type As String
        ReadOnly Property Count As Integer
        Function GetStateListInterface(ByVal a_iIndex As Integer) As IStateList
        Function GetStateListInterface(ByVal a_strPath As String) As IStateList
        Function GetStateInterface(ByVal a_strPath As String) As IStateList
        Function GetProperty(ByVal a_strPath As String) As Object
        Function GetProperty(ByVal a_strPath As String, ByRef a_pValue As Object) As Boolean
    End Interface

    Public Interface IStateListOwner
        ReadOnly Property StateListInterface As IStateList
    End Interface

    Public Interface IUserList
        ReadOnly Property Count As Integer
        Function GetUserInterface(ByVal a_iIndex As Integer) As IUser
        ''' <summary>A copy that later joins and leaves do not change.</summary>
        Function Clone() As IUserList
    End Interface

    Public Interface ISessionList
        ReadOnly Property Count As Integer
        Function GetSessionInterface(ByVal a_iIndex As Integer) As ISession
        Function GetSessionInterface(ByVal a_strSessionId As String) As ISession
    End Interface

    Public Interface IClassRoomList
        ReadOnly Property Count As Integer
        Function GetClassRoomInterface(ByVal a_iIndex As Integer) As IClassRoom
        Function GetClassRoomInterface(ByVal a_strName As String) As IClassRoom
    End Interface

    Public Interface ISessionListOwner
        ReadOnly Property SessionListInterface As ISessionList
    End Interface

    Public Interface IClassRoom
        Inherits IItem, IStateListOwner, ISessionListOwner
        ReadOnly Property Name As String
        ReadOnly Property UserListInterface As IUserList
    End Interface

    Public Interface ISession
        Inherits IItem, IStateListOwner
        ReadOnly Property SessionId As String
        ReadOnly Property UserListInterface As IUserList
    End Interface

    Public Interface IUser
        Inherits IItem, IStateListOwner
        ReadOnly Property Type As UserType
        ''' <summary>The workstation number, unique within the domain.</summary>
        ReadOnly Property WsId As Integer
        ReadOnly Property Domain As String
        ''' <summary>Nothing until the workstation has told who it is.</summary>
        ReadOnly Property Info As UserInfo
        ''' <summary>The server a thin client is connected through; Nothing for a workstation.</summary>
        ReadOnly Property Parent As IItem
    End Interface

    ''' <summary>The computer and login that a user connects from.</summary>
    Public Class UserInfo
        Public Property ComputerName As String = ""
        Public Property DnsName As String = ""
        Public Property UserName As String = ""
        Public Property IP As String = ""
        Public Property MAC As String = ""
    End Class

    Public Interface IPropertyBag
    End Interface

    ''' <summary>
    ''' States to set or remove in one call, in the order they were put in. Inherit also applies
    ''' them to the users of the target, SessionsInherit to the sessions of a target classroom.
    ''' </summary>
    Public Class PropertyBag
        Implements IPropertyBag

        Private ReadOnly m_Names As New List(Of String)
        Private ReadOnly m_Values As New Dictionary(Of String, Object)

        Public Property Inherit As Boolean
        Public Property SessionsInherit As Boolean
        Public Property MachineLevel As Boolean
        Public Property VisibleToAll As Boolean

        Public Sub SetProperty(ByVal a_strName As String, ByVal a_pValue As Object)
            If Not m_Values.ContainsKey(a_strName) Then m_Names.Add(a_strName)
            m_Values(a_strName) = a_pValue
        End Sub

        ''' <summary>The same as SetProperty.</summary>
        Public Sub Add(ByVal a_strName As String, ByVal a_pValue As Object)
            SetProperty(a_strName, a_pValue)
        End Sub

        Public Function GetProperty(ByVal a_strName As String) As Object
            Dim value As Object = Nothing
            m_Values.TryGetValue(a_strName, value)
            Return value
        End Function

        Friend ReadOnly Property Names As List(Of String)
            Get
                Return m_Names
            End Get
        End Property
    End Class

End Namespace
