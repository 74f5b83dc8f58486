Imports BrandPridelio.TutorCommon

''' <summary>
''' One workstation of the classroom: a student icon, or this tutor's own workstation
''' (MYWORKSTATION). It keeps what the class file and the state manager tell of it, mirrors its
''' state to its STM user, and raises a Changed event for every value its view shows.
''' </summary>
Public Class clsUser
    Implements iSTMItem, IDisposable

#Region " Events "
    Public Event STSInterpreterNumChanged(ByVal pos As Integer)
    Public Event STSRoleChanged(ByVal role As InterpretingControl.Role)
    Public Event TestIDChanged(ByVal sID As String)
    Public Event ClassroomPosChanged(ByVal Position As String)
    Public Event AcceptStatusChanged(ByVal Connected As Boolean)
    Public Event HelpStateChanged(ByVal State As Boolean)
    Public Event HilightChanged()
    Public Event LocationChanged(ByVal loc As Point)
    Public Event MessageChanged()
    Public Event LessonInfoChanged(ByRef LInfo As ContentWindow2.LessonInfo)
    Public Event NameChanged(ByVal Name As String)
    Public Event STSLanguageChanged(ByVal Language As String)
    Public Event SessionChanged()
    Public Event GroupChanged(ByVal oGroup As clsGroup)
    Public Event ConferenceChanged(ByVal conf As RoundTableLogic.Conference)
    Public Event StudentLicenseStateChanged(ByVal iState As Pridelio.Licensing.ServerClientCommon.Result)
    Public Event ChairmanStateChanged(ByVal bState As Boolean)
    Public Event CultureChanged()
#End Region

#Region " Members "
    Private m_iSTSInterpreterNum As Integer
    Private m_STSRole As InterpretingControl.Role
    Private m_sTestID As String = ""
    Private m_sClassroomPos As String = ""
    Private m_bAccepted As Boolean
    Private m_bHelpState As Boolean
    Private m_bHilight As Boolean
    Private m_pLocation As Point
    Private m_oMessage As GUIMessages.UserMessage
    Private m_oLessonInfo As ContentWindow2.LessonInfo
    Private m_sName As String = ""
    Private m_sSTSLanguage As String = ""
    Private m_oSession As clsSession
    Private m_oGroup As clsGroup
    Private m_oConference As RoundTableLogic.Conference
    Private m_LicenseResult As Pridelio.Licensing.ServerClientCommon.Result
    Private m_bChairman As Boolean
    Private m_sCulture As String = ""
    Private m_bThumbNailView As Boolean
    Private m_bMonitorView As Boolean
    Private m_oView As clsStudentView
    Private m_oThumbView As ScreenTransfer.ScreenView
    Private m_szThumbnailView As Size
    ''' <summary>The order in which the student called the tutor; 0 when not calling.</summary>
    Public m_studentCallOrder As Integer
#End Region

#Region " Identity "
    Public Property ID As Integer
    Public Property SessionID As String = "0"
    Public Property WSDomain As String = ""
    Public Property WSNumber As String = ""
    Public Property MACAddress As String = ""
    Public Property ComputerName As String = ""
    Public Property LoginName As String = ""
    Public Property LDAPName As String
    Public Property UniqueName As String = ""
    Public Property ConnectionType As StudentConnectionType
    Public Property VolumeGain As Double
    Public Property VersionText As String = ""
    Public Property Identified As Boolean
    Public Property STMUser As STM.Objects.IUser

    ''' <summary>The workstation key "domain:number", as the corridor list keys it.</summary>
    Public ReadOnly Property WS_ID As String
        Get
            Return WSDomain & ":" & WSNumber
        End Get
    End Property

    Public ReadOnly Property View As clsStudentView
        Get
            Return m_oView
        End Get
    End Property
#End Region

#Region " State "
    Public Property Failure As Boolean
    Public Property FailureText As String = ""
    Public Property FileTransferredText As String = ""
    Public Property IsHost As Boolean
    Public Property PairTestID As String = ""
    Public Property PlayerFileFullName As String
    Public Property UpdatingSW As Boolean
    Public Property CTRLKeyPressed As Boolean
    Public Property JoinTime As Long
    Public Property JoinRequestTime As Long
    Public Property Systest_PlayerSendTime As Long
    Public Property Systest_PlayerReceiveTime As Long
    Public Property Systest_PlayerResponseMIN As Long = Long.MaxValue
    Public Property Systest_PlayerResponseMAX As Long = Long.MinValue
    Public Property Systest_PropertySendTime As Long
    Public Property Systest_PropertyReceiveTime As Long
    Public Property Systest_PropertyResponseMIN As Long = Long.MaxValue
    Public Property Systest_PropertyResponseMAX As Long = Long.MinValue
    Public Property Systest_ThumbSendTime As Long
    Public Property Systest_ThumbReceiveTime As Long
    Public Property Systest_ThumbResponseMAX As Long = Long.MinValue

    ''' <summary>The file name part of PlayerFileFullName.</summary>
    Public ReadOnly Property PlayerFileName As String
        Get
            If PlayerFileFullName Is Nothing Then Return ""
            Return IO.Path.GetFileName(PlayerFileFullName)
        End Get
    End Property

    Public ReadOnly Property MessageText As String
        Get
            If m_oMessage Is Nothing Then Return Nothing
            Return m_oMessage.Message
        End Get
    End Property

    Public Property Name As String
        Get
            Return m_sName
        End Get
        Set(ByVal Value As String)
            m_sName = Value
            RaiseEvent NameChanged(Value)
        End Set
    End Property

    Public Property ClassroomPos As String
        Get
            Return m_sClassroomPos
        End Get
        Set(ByVal Value As String)
            m_sClassroomPos = Value
            RaiseEvent ClassroomPosChanged(Value)
        End Set
    End Property

    Public Property Location As Point
        Get
            Return m_pLocation
        End Get
        Set(ByVal Value As Point)
            m_pLocation = Value
            If m_oThumbView IsNot Nothing Then m_oThumbView.Location = Value
            RaiseEvent LocationChanged(Value)
        End Set
    End Property

    Public Property Accepted As Boolean
        Get
            Return m_bAccepted
        End Get
        Set(ByVal Value As Boolean)
            m_bAccepted = Value
            RaiseEvent AcceptStatusChanged(Value)
        End Set
    End Property

    Public Property Session As clsSession
        Get
            Return m_oSession
        End Get
        Set(ByVal Value As clsSession)
            m_oSession = Value
            If Value IsNot Nothing Then SessionID = Value.ID
            RaiseEvent SessionChanged()
        End Set
    End Property

    Public Property HelpState As Boolean
        Get
            Return m_bHelpState
        End Get
        Set(ByVal Value As Boolean)
            m_bHelpState = Value
            RaiseEvent HelpStateChanged(Value)
        End Set
    End Property

    Public Property Hilight As Boolean
        Get
            Return m_bHilight
        End Get
        Set(ByVal Value As Boolean)
            m_bHilight = Value
            RaiseEvent HilightChanged()
        End Set
    End Property

    ''' <summary>The text message the student sent; Nothing when there is none.</summary>
    Public Property Message As GUIMessages.UserMessage
        Get
            Return m_oMessage
        End Get
        Set(ByVal Value As GUIMessages.UserMessage)
            m_oMessage = Value
            RaiseEvent MessageChanged()
        End Set
    End Property

    Public Property LessonInfo As ContentWindow2.LessonInfo
        Get
            Return m_oLessonInfo
        End Get
        Set(ByVal Value As ContentWindow2.LessonInfo)
            m_oLessonInfo = Value
            RaiseEvent LessonInfoChanged(m_oLessonInfo)
        End Set
    End Property

    Public Property TestID As String
        Get
            Return m_sTestID
        End Get
        Set(ByVal Value As String)
            m_sTestID = Value
            RaiseEvent TestIDChanged(Value)
        End Set
    End Property

    Public Property Group As clsGroup
        Get
            Return m_oGroup
        End Get
        Set(ByVal Value As clsGroup)
            m_oGroup = Value
            RaiseEvent GroupChanged(Value)
        End Set
    End Property

    Public Property Conference As RoundTableLogic.Conference
        Get
            Return m_oConference
        End Get
        Set(ByVal Value As RoundTableLogic.Conference)
            m_oConference = Value
            RaiseEvent ConferenceChanged(Value)
        End Set
    End Property

    Public Property Chairman As Boolean
        Get
            Return m_bChairman
        End Get
        Set(ByVal Value As Boolean)
            m_bChairman = Value
            RaiseEvent ChairmanStateChanged(Value)
        End Set
    End Property

    Public Property LicenseResult As Pridelio.Licensing.ServerClientCommon.Result
        Get
            Return m_LicenseResult
        End Get
        Set(ByVal Value As Pridelio.Licensing.ServerClientCommon.Result)
            m_LicenseResult = Value
            RaiseEvent StudentLicenseStateChanged(Value)
        End Set
    End Property

    Public Property STSRole As InterpretingControl.Role
        Get
            Return m_STSRole
        End Get
        Set(ByVal Value As InterpretingControl.Role)
            m_STSRole = Value
            RaiseEvent STSRoleChanged(Value)
        End Set
    End Property

    Public Property STSInterpreterNum As Integer
        Get
            Return m_iSTSInterpreterNum
        End Get
        Set(ByVal Value As Integer)
            m_iSTSInterpreterNum = Value
            RaiseEvent STSInterpreterNumChanged(Value)
        End Set
    End Property

    Public Property STSLanguage As String
        Get
            Return m_sSTSLanguage
        End Get
        Set(ByVal Value As String)
            m_sSTSLanguage = Value
            RaiseEvent STSLanguageChanged(Value)
        End Set
    End Property

    ''' <summary>The language the student's own programs are told to use.</summary>
    Public Property Culture As String
        Get
            Return m_sCulture
        End Get
        Set(ByVal Value As String)
            m_sCulture = Value
            RaiseEvent CultureChanged()
        End Set
    End Property
#End Region

#Region " Monitor and thumbnail "
    ''' <summary>The student's screen shows in the tutor's screen view.</summary>
    Public Property MonitorView As Boolean
        Get
            Return m_bMonitorView
        End Get
        Set(ByVal Value As Boolean)
            m_bMonitorView = Value
            MySTM.Monitor(Me, Value)
        End Set
    End Property

    Public Sub MonitorView_BringToFront()
        If m_bMonitorView Then MySTM.Monitor(Me, True)
    End Sub

    ''' <summary>
    ''' Shows the student's screen thumbnail over its icon in the classroom.
    ''' </summary>
    Public Property ThumbNailView As Boolean
        Get
            Return m_bThumbNailView
        End Get
        Set(ByVal Value As Boolean)
            m_bThumbNailView = Value
            If Value AndAlso m_oThumbView Is Nothing Then
                m_oThumbView = New ScreenTransfer.ScreenView With {.Location = Location, .Size = ThumbnailViewSize, .SizeMode = PictureBoxSizeMode.StretchImage}
                APPVIEW.pnlClassroom.Controls.Add(m_oThumbView)
                m_oThumbView.BringToFront()
            ElseIf Not Value AndAlso m_oThumbView IsNot Nothing Then
                m_oThumbView.Dispose()
                m_oThumbView = Nothing
            End If
        End Set
    End Property

    Public Property ThumbnailViewSize As Size
        Get
            If m_szThumbnailView.IsEmpty Then Return APPMODEL.TutorPreference.ThumbNailSizeClassroom
            Return m_szThumbnailView
        End Get
        Set(ByVal Value As Size)
            m_szThumbnailView = Value
            If m_oThumbView IsNot Nothing Then m_oThumbView.Size = Value
        End Set
    End Property

    Public Sub ThumbNailView_BringToFront()
        If m_oThumbView IsNot Nothing Then m_oThumbView.BringToFront()
    End Sub
#End Region

#Region " Init/Close "
    ''' <summary>
    ''' Puts the student's icon on the classroom panel.
    ''' </summary>
    Public Sub Initialize()
        If m_oView Is Nothing Then
            m_oView = New clsStudentView
            m_oView.Model = Me
            m_oView.Initialize()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ThumbNailView = False
        ' The student keeps its session, which the callers still count it out of
        ' (ChangeStudentAcceptStatus).
        If m_oView IsNot Nothing Then
            m_oView.Dispose()
            m_oView = Nothing
        End If
        m_oGroup = Nothing
    End Sub
#End Region

#Region " STM "
    Public ReadOnly Property Identifier As String Implements iSTMItem.Identifier
        Get
            Return ID.ToString
        End Get
    End Property

    Public ReadOnly Property STMItem As STM.Objects.IItem Implements iSTMItem.STMItem
        Get
            Return STMUser
        End Get
    End Property

    Private ReadOnly Property States As STM.Objects.IStateList
        Get
            If STMUser Is Nothing Then Return Nothing
            Return CType(STMUser, STM.Objects.IStateListOwner).StateListInterface
        End Get
    End Property

    Public Function GetSTMProperty(ByVal sPropertyName As String) As Object Implements iSTMItem.GetSTMProperty
        If sPropertyName Is Nothing OrElse States Is Nothing Then Return Nothing
        Return States.GetProperty(sPropertyName)
    End Function

    Public Function RemoveSTMProperty(ByVal sPropertyName As String, Optional ByVal bUserInherit As Boolean = True) As Boolean Implements iSTMItem.RemoveSTMProperty
        If sPropertyName Is Nothing Then Return False
        Dim oProperty As New STM.Objects.PropertyBag
        oProperty.SetProperty(sPropertyName, Nothing)
        oProperty.Inherit = bUserInherit
        Return RemoveSTMPropertyBag(oProperty)
    End Function

    ''' <summary>Removes every property that the bag names.</summary>
    Public Function RemoveSTMPropertyBag(ByVal oProperties As STM.Objects.PropertyBag) As Boolean
        If STMUser Is Nothing OrElse MySTM Is Nothing OrElse MySTM.Statemanager Is Nothing Then Return False
        Return MySTM.Statemanager.CommonOperations.RemoveState(MySTM.Classroom, STMUser, oProperties)
    End Function

    Public Function SetSTMProperty(ByVal sPropertyName As String, ByVal Value As Object, Optional ByVal bUserInherit As Boolean = False, Optional ByVal bVisibleToAll As Boolean = False) As Boolean Implements iSTMItem.SetSTMProperty
        If sPropertyName Is Nothing OrElse STMUser Is Nothing Then Return False
        If MySTM Is Nothing OrElse MySTM.Statemanager Is Nothing Then Return False
        Dim oProperty As New STM.Objects.PropertyBag
        oProperty.SetProperty(sPropertyName, Value)
        oProperty.Inherit = bUserInherit
        oProperty.VisibleToAll = bVisibleToAll
        Return MySTM.Statemanager.CommonOperations.SetState(MySTM.Classroom, STMUser, oProperty)
    End Function

    ''' <summary>The state list under sPath, or Nothing.</summary>
    Private Function GetStates(ByVal sPath As String) As STM.Objects.IStateList
        If States Is Nothing Then Return Nothing
        Return States.GetStateInterface(sPath)
    End Function

    Private Function CountStates(ByVal sPath As String) As Integer
        Dim oList As STM.Objects.IStateList = GetStates(sPath)
        If oList Is Nothing Then Return 0
        Return oList.Count
    End Function

    Public Function GetLaunchedProgramCount() As Integer
        Return CountStates(STM.Names.Workstation.Programs._Path)
    End Function

    Public Function GetLaunchedDocumentCount() As Integer
        Return CountStates(STM.Names.Workstation.Documents._Path)
    End Function

    ''' <summary>
    ''' Matches the file name part of the launched documents; "*.*" means any document.
    ''' </summary>
    Public Function is_file_launched(ByVal sFileFullname As String) As Boolean
        Return IsLaunched(STM.Names.Workstation.Documents._Path, sFileFullname)
    End Function

    Public Function is_program_launched(ByVal sProgram As String) As Boolean
        Return IsLaunched(STM.Names.Workstation.Programs._Path, sProgram)
    End Function

    Private Function IsLaunched(ByVal sPath As String, ByVal sName As String) As Boolean
        Dim oList As STM.Objects.IStateList = GetStates(sPath)
        If oList Is Nothing OrElse sName Is Nothing Then Return False
        If sName.Equals("*.*") Then Return oList.Count > 0
        Dim sFile As String = IO.Path.GetFileName(sName.Replace(Chr(34), ""))
        For i As Integer = 0 To oList.Count - 1
            If IO.Path.GetFileName(CStr(oList.GetStateListInterface(i).Type).Replace(Chr(34), "")).Equals(sFile) Then Return True
        Next
        Return False
    End Function

    ''' <summary>True while the student's screen is sent to another receiver.</summary>
    Public Function is_screen_receiver() As Boolean
        Return GetStates(STM.Names.Screen.Receive._Path) IsNot Nothing
    End Function

    ''' <summary>True while this workstation sends its screen.</summary>
    Public Function is_screen_transfer() As Boolean
        Return GetStates(STM.Names.Screen.Transfer._Path) IsNot Nothing
    End Function

    ''' <summary>sStreamName gets the name of the first stream when one runs.</summary>
    Public Function is_video_streaming(ByRef sStreamName As String) As Boolean
        Dim oList As STM.Objects.IStateList = GetStates(STM.Names.Streamer._Path)
        If oList Is Nothing Then Return False
        sStreamName = CStr(oList.GetStateListInterface(0).Type)
        Return True
    End Function

    ''' <summary>Handout files shared to this student, keyed by path.</summary>
    Public Function GetHandoutFiles() As SortedList
        Dim tmp As New SortedList
        Dim oList As STM.Objects.IStateList = GetStates(STM.Names.Workstation.Handouts._Path)
        If oList IsNot Nothing Then
            For i As Integer = 0 To oList.Count - 1
                Dim sPath As String = CStr(oList.GetStateListInterface(i).Type)
                If Not tmp.ContainsKey(sPath) Then tmp.Add(sPath, CStr(oList.GetStateListInterface(i).Value))
            Next
        End If
        Return tmp
    End Function

    ''' <summary>
    ''' The deny or allow list, a "|"-separated string, split into trimmed keys.
    ''' </summary>
    Public Function GetBlockedApps(ByVal denied As Boolean) As SortedList
        Dim tmp As New SortedList
        Dim sList As String = STM.Names.Workstation.Programs._Path & STM.Names._Separator & CStr(IIf(denied, CMCCommon.CMCCommonDefs.RROBJ_WKSCTRL_PROP_DENY_APP_LIST, CMCCommon.CMCCommonDefs.RROBJ_WKSCTRL_PROP_ALLOW_APP_LIST))
        Dim oList As STM.Objects.IStateList = GetStates(sList)
        If oList IsNot Nothing AndAlso oList.Value IsNot Nothing Then
            For Each sApp As String In CStr(oList.Value).Split("|"c)
                sApp = sApp.Trim()
                If sApp.Length > 0 AndAlso Not tmp.ContainsKey(sApp) Then tmp.Add(sApp, sApp)
            Next
        End If
        Return tmp
    End Function
#End Region

End Class
