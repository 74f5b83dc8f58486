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
End Class
