Imports GUICommon.Enums

''' <summary>
''' The activity types by which a session chooses its activity view; the same values as the
''' clsActivity.ACT_ constants.
''' </summary>
Partial Public Class clsActivities
    Public Const ACTIVITY_SELFACCESS As Integer = clsActivity.ACT_SELFACCESS
    Public Const ACTIVITY_VOCAB As Integer = clsActivity.ACT_VOCAB
    Public Const ACTIVITY_WEBBROWSING As Integer = GUIActivityTypes.ActivityWebBrowsing
    Public Const ACTIVITY_TUTORING As Integer = clsActivity.ACT_TUTORING
    Public Const ACTIVITY_LISTENING_COMP As Integer = clsActivity.ACT_LISTENING_COMP
    Public Const ACTIVITY_GROUP_DISCUSSION As Integer = clsActivity.ACT_DISCUSSION
    Public Const ACTIVITY_MODEL_IMITATION As Integer = clsActivity.ACT_MODEL_IMIT
    Public Const ACTIVITY_READING_PRACTICE As Integer = clsActivity.ACT_READING_PRACT
    Public Const ACTIVITY_ASSESSMENT_PREDEFINED As Integer = clsActivity.ACT_APTEST
    Public Const ACTIVITY_EXAM As Integer = clsActivity.ACT_EXAM
    Public Const ACTIVITY_ROUNDTABLE As Integer = clsActivity.ACT_ROUND_TABLE
    Public Const ACTIVITY_CUSTOM As Integer = clsActivity.ACT_CUSTOM_ACTIVITY
    Public Const ACTIVITY_TEM4 As Integer = clsActivity.ACT_TEM4
    Public Const ACTIVITY_TEM8 As Integer = clsActivity.ACT_TEM8
    Public Const ACTIVITY_EXERCISE As Integer = clsActivity.ACT_CONTENT_EXERCISE
    Public Const ACTIVITY_PHONE As Integer = clsActivity.ACT_TELEPHONE
    Public Const ACTIVITY_PRONOUNCE As Integer = clsActivity.ACT_PRONOUNCE
    Public Const ACTIVITY_VIDEOPAIRING As Integer = clsActivity.ACT_VIDEOPAIRING
    Public Const ACTIVITY_INTERPRETING_STS As Integer = clsActivity.ACT_INTERPRETING_STS
    Public Const ACTIVITY_INTERPRETING As Integer = clsActivity.ACT_INTERPRETING

    Private m_oProductItems As SortedList

    ''' <summary>
    ''' The activities the sessions offer (TutorPreference.Activities): what GetProductActivities
    ''' gives the licensed product, taken once the licence's module check is done; until then what
    ''' it gives a product without a licence, the custom activities alone.
    ''' </summary>
    Friend ReadOnly Property ProductItems As SortedList
        Get
            If m_oProductItems Is Nothing Then
                m_oProductItems = New SortedList
                AddCustomActivities(APPSETTINGS.Folder, m_oProductItems)
            End If
            Return m_oProductItems
        End Get
    End Property

    ''' <summary>
    ''' Takes the licensed product's activities, its module licences being known, and gives them to
    ''' the sessions. The licences' products stand for the catalogue's product lines as the
    ''' Preferences' activity boxes treat them: Study 1200 (92) every activity, Study 700 (91) the
    ''' licensed modules with discussion, the others self access, tutoring and the exam.
    ''' </summary>
    Friend Sub TakeProductActivities()
        Dim eProduct As ProductID = ProductID.ProductID_PridelioStudio
        If APPMODEL.License.ProductID = 92 Then eProduct = ProductID.ProductID_All
        If APPMODEL.License.ProductID = 91 Then eProduct = ProductID.ProductID_Colibri
        Dim oList As SortedList = GetProductActivities(eProduct)
        ' A licence answered again (after a reconnection) with the same activities leaves the
        ' sessions and their running activities as they are.
        If String.Join(",", oList.Keys.Cast(Of Object)) = String.Join(",", ProductItems.Keys.Cast(Of Object)) Then Return
        m_oProductItems = oList
        APPMODEL.Controller.PopulateActivities(m_oProductItems, True)
    End Sub
End Class
