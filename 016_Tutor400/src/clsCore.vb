''' <summary>
''' Holds three plain data classes. clsFileCopyInfo carries the source and destination of a copy, an
''' overwrite flag, a FileInfo and a list-view key, with no logic of its own. clsGroup keeps its
''' users in a key-sorted list and holds an STM session. It reads properties from that session's
''' state list, and sends set and remove requests to the state manager reached through MySTM,
''' together with MySTM.Classroom. clsLicense pairs a product number with a license object and
''' copies itself shallowly.
''' </summary>
Public Class clsFileCopyInfo
    Private m_sCopyFrom As String
    Public Property CopyFrom() As String
        Get
            Return m_sCopyFrom
        End Get
        Set(ByVal Value As String)
            m_sCopyFrom = Value
        End Set
    End Property

    Private m_sCopyTo As String
    Public Property CopyTo() As String
        Get
            Return m_sCopyTo
        End Get
        Set(ByVal Value As String)
            m_sCopyTo = Value
        End Set
    End Property


    Private m_bOverwrite As Boolean
    Public Property OverWrite() As Boolean
        Get
            Return m_bOverwrite
        End Get
        Set(ByVal Value As Boolean)
            m_bOverwrite = Value
        End Set
    End Property

    Private m_oFileInfo As IO.FileInfo
    Public Property FileInfo() As IO.FileInfo
        Get
            Return m_oFileInfo
        End Get
        Set(ByVal Value As IO.FileInfo)
            m_oFileInfo = Value
        End Set
    End Property

    Private m_sListViewID As String
    Public Property ListViewID() As String
        Get
            Return m_sListViewID
        End Get
        Set(ByVal Value As String)
            m_sListViewID = Value
        End Set
    End Property

End Class

Public Class clsGroup
    Implements iSTMItem, IDisposable
    ''' <summary>
    ''' Sorted by key, so enumeration is in key order rather than insertion order; adding a key that
    ''' is already present throws ArgumentException.
    ''' </summary>
    Friend Users As SortedList(Of String, clsUser) = New SortedList(Of String, clsUser)
    Private m_ID As String
    Public Property ID() As String
        Get
            Return m_ID
        End Get
        Set(ByVal Value As String)
            m_ID = Value
        End Set
    End Property

#Region " STM "
    Private m_oSTMSes As STM.Objects.ISession
    Private m_sLabel As String
    Private m_Labels As SortedList = Nothing

    ''' <summary>
    ''' The group's ID is the name it is known by to the STM layer, so changing ID changes what
    ''' Identifier returns.
    ''' </summary>
    Public ReadOnly Property Identifier() As String Implements iSTMItem.Identifier
        Get
            Return ID
        End Get
    End Property

    ''' <summary>
    ''' The session object itself serves as the STM item, so this is Nothing until STMSession is
    ''' assigned.
    ''' </summary>
    Public ReadOnly Property STMItem() As STM.Objects.IItem Implements iSTMItem.STMItem
        Get
            Return STMSession
        End Get
    End Property

    ''' <summary>
    ''' Reads straight from the session's state list. DirectCast requires the session to implement
    ''' IStateListOwner, otherwise it throws InvalidCastException. A Nothing name or session gives
    ''' Nothing.
    ''' </summary>
    Public Function GetSTMProperty(ByVal sPropertyName As String) As Object Implements iSTMItem.GetSTMProperty
        If sPropertyName Is Nothing Then Return Nothing
        If STMSession Is Nothing Then Return Nothing

        Return DirectCast(STMSession, STM.Objects.IStateListOwner).StateListInterface.GetProperty(sPropertyName)
    End Function

    ''' <summary>
    ''' Builds a one-entry PropertyBag with the name mapped to Nothing and hands it to RemoveState
    ''' for this session and MySTM.Classroom. Inherit defaults to True here, unlike in
    ''' SetSTMProperty. Returns False without calling anything if the name, session, MySTM or its
    ''' Statemanager is missing.
    ''' </summary>
    Public Function RemoveSTMProperty(ByVal sPropertyName As String, Optional ByVal bUserInherit As Boolean = True) As Boolean Implements iSTMItem.RemoveSTMProperty
        If sPropertyName Is Nothing Then Return False
        If STMSession Is Nothing Then Return False
        If MySTM Is Nothing OrElse MySTM.Statemanager Is Nothing Then Return False

        Dim oProperty As New STM.Objects.PropertyBag
        oProperty.SetProperty(sPropertyName, Nothing)
        oProperty.Inherit = bUserInherit

        Return MySTM.Statemanager.CommonOperations.RemoveState(MySTM.Classroom, STMSession, oProperty)
    End Function

    ''' <summary>
    ''' Wraps name and value in a PropertyBag and passes it to SetState. Inherit and VisibleToAll
    ''' both default to False. STMSession is not checked here, so whatever it holds, including
    ''' Nothing, is passed on.
    ''' </summary>
    Public Function SetSTMProperty(ByVal sPropertyName As String, ByVal Value As Object, Optional ByVal bUserInherit As Boolean = False, Optional ByVal bVisibleToAll As Boolean = False) As Boolean Implements iSTMItem.SetSTMProperty
        If sPropertyName Is Nothing Then Return False
        If MySTM Is Nothing OrElse MySTM.Statemanager Is Nothing Then Return False

        Dim oProperty As New STM.Objects.PropertyBag()

        oProperty.SetProperty(sPropertyName, Value)
        oProperty.Inherit = bUserInherit
        oProperty.VisibleToAll = bVisibleToAll
        Return MySTM.Statemanager.CommonOperations.SetState(MySTM.Classroom, STMSession, oProperty)
    End Function

    <CLSCompliant(False)> _
    Public Property STMSession() As STM.Objects.ISession
        Get
            Return m_oSTMSes
        End Get
        Set(ByVal Value As STM.Objects.ISession)
            m_oSTMSes = Value
        End Set
    End Property

    Public Property Label() As String
        Get
            Return m_sLabel
        End Get
        Set(ByVal Value As String)
            m_sLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing, not an empty list, so readers must check before use.
    ''' </summary>
    Public Property Labels() As SortedList
        Get
            Return m_Labels
        End Get
        Set(ByVal value As SortedList)
            m_Labels = value
        End Set
    End Property


#End Region

    Public Enum ActivityGroupType
        Regular
        Phone
        STS
        STSInterpreters
    End Enum
    ''' <summary>
    ''' Every new group is Regular until a caller changes it.
    ''' </summary>
    Public GroupType As ActivityGroupType = ActivityGroupType.Regular

    Private m_bDeleteWhenCreated As Boolean
    Property DeleteWhenCreated() As Boolean
        Get
            Return m_bDeleteWhenCreated
        End Get
        Set(ByVal Value As Boolean)
            m_bDeleteWhenCreated = Value
        End Set
    End Property


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                m_oSTMSes = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the garbage collector not to run a finalizer for this object once it has been
        ' disposed.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

    Private m_dVolumeGain As Double
    Friend Property VolumeGain() As Double
        Get
            Return m_dVolumeGain
        End Get
        Set(ByVal Value As Double)
            m_dVolumeGain = Value
        End Set
    End Property

End Class

Public Class clsLicense
    Implements ICloneable

    Public ProductID As Int32
    <CLSCompliant(False)>
    Public LicInfo As New Pridelio.Licensing.License

    ''' <summary>
    ''' MemberwiseClone copies ProductID by value but shares the same LicInfo object, so changing
    ''' the license through the copy also changes the original's.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function


End Class
