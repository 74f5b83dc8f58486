''' <summary>
''' Holds the state and settings of one test run: its TestState, test name and number, institute
''' name and collection folder, which callers set and read freely, plus seven phase durations. The
''' durations are copied from RegLOCALMACHINE by field initializers when an instance is created and
''' exposed read-only, so a change to those settings reaches only objects created afterwards.
''' </summary>
Public Class clsTEMInfo

    ''' <summary>
    ''' Starts as NotInitialized; the setter enforces no order of state changes, so any value can be
    ''' assigned at any time.
    ''' </summary>
    Private m_CurrentState As GUICommon.TEMActivity.TestState = GUICommon.TEMActivity.TestState.NotInitialized
    ''' <summary>
    ''' The string fields start as empty strings rather than Nothing, so callers can compare or
    ''' concatenate them before anything is assigned.
    ''' </summary>
    Private m_sTestName As String = ""
    Private m_sTestNumber As String = ""
    Private m_sInstituteName As String = ""
    Private m_sCollectionFolder As String = ""

    ''' <summary>
    ''' Each duration is read once per instance and has no setter; its unit is whatever
    ''' RegLOCALMACHINE returns.
    ''' </summary>
    Private m_iRetellRecordTime As Integer = RegLOCALMACHINE.TEMRetellRecordTime
    Private m_iImpromptuRecordTime As Integer = RegLOCALMACHINE.TEMImpromptuRecordTime
    Private m_iImpromptuReadTime As Integer = RegLOCALMACHINE.TEMImpromptuReadTime
    Private m_iDialogReadTime As Integer = RegLOCALMACHINE.TEMDialogReadTime
    Private m_iDialogRecordTime As Integer = RegLOCALMACHINE.TEMDialogRecordTime
    Private m_iCommentPrepareTime As Integer = RegLOCALMACHINE.TEMCommentPrepareTime
    Private m_iCommentRecordTime As Integer = RegLOCALMACHINE.TEMCommentRecordTime

    Public Property TestState() As GUICommon.TEMActivity.TestState
        Get
            Return m_CurrentState
        End Get
        Set(ByVal value As GUICommon.TEMActivity.TestState)
            m_CurrentState = value
        End Set
    End Property

    Public Property TestName() As String
        Get
            Return m_sTestName
        End Get
        Set(ByVal value As String)
            m_sTestName = value
        End Set
    End Property

    Public Property InstituteName() As String
        Get
            Return m_sInstituteName
        End Get
        Set(ByVal value As String)
            m_sInstituteName = value
        End Set
    End Property
    Public Property TestNumber() As String
        Get
            Return m_sTestNumber
        End Get
        Set(ByVal value As String)
            m_sTestNumber = value
        End Set
    End Property
    Public Property CollectionFolder() As String
        Get
            Return m_sCollectionFolder
        End Get
        Set(ByVal value As String)
            m_sCollectionFolder = value
        End Set
    End Property

    Public ReadOnly Property DialogRecordTime() As Integer
        Get
            Return Me.m_iDialogRecordTime
        End Get
    End Property
    Public ReadOnly Property DialogReadTime() As Integer
        Get
            Return Me.m_iDialogReadTime
        End Get
    End Property
    Public ReadOnly Property RetellRecordTime() As Integer
        Get
            Return Me.m_iRetellRecordTime
        End Get
    End Property

    Public ReadOnly Property ImpromptuRecordTime() As Integer
        Get
            Return Me.m_iImpromptuRecordTime
        End Get
    End Property

    Public ReadOnly Property ImpromptuReadTime() As Integer
        Get
            Return Me.m_iImpromptuReadTime
        End Get
    End Property

    Public ReadOnly Property CommentPrepareTime() As Integer
        Get
            Return Me.m_iCommentPrepareTime
        End Get
    End Property
    Public ReadOnly Property CommentRecordTime() As Integer
        Get
            Return Me.m_iCommentRecordTime
        End Get
    End Property
End Class
