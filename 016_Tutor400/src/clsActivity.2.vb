Imports GUICommon.Enums

''' <summary>
''' The activity types, as clsActivity.Type, the class file and the students know them.
''' </summary>
Partial Public Class clsActivity
    Public Const ACT_SELFACCESS As Integer = GUIActivityTypes.ActivitySelfAccess
    Public Const ACT_VOCAB As Integer = GUIActivityTypes.ActivityVocabulary
    Public Const ACT_TUTORING As Integer = GUIActivityTypes.ActivityTutoring
    Public Const ACT_LISTENING_COMP As Integer = GUIActivityTypes.ActivityListeningComprehension
    Public Const ACT_DISCUSSION As Integer = GUIActivityTypes.ActivityDiscussion
    Public Const ACT_MODEL_IMIT As Integer = GUIActivityTypes.ActivityModelImitation
    Public Const ACT_READING_PRACT As Integer = GUIActivityTypes.ActivityReadingPractice
    Public Const ACT_EXAM As Integer = GUIActivityTypes.ActivityExam
    Public Const ACT_APTEST As Integer = GUIActivityTypes.ActivityAPTest
    Public Const ACT_CUSTOM_ACTIVITY As Integer = GUIActivityTypes.ActivityCustom
    Public Const ACT_ROUND_TABLE As Integer = GUIActivityTypes.ActivityRoundTable
    Public Const ACT_TEM4 As Integer = GUIActivityTypes.ActivityTEM4
    Public Const ACT_TEM8 As Integer = GUIActivityTypes.ActivityTEM8
    Public Const ACT_CONTENT_EXERCISE As Integer = GUIActivityTypes.ActivityContentExercise
    Public Const ACT_TELEPHONE As Integer = GUIActivityTypes.ActivityPhone
    Public Const ACT_PRONOUNCE As Integer = GUIActivityTypes.ActivityPronounce
    Public Const ACT_INTERPRETING As Integer = GUIActivityTypes.ActivityInterpreting
    Public Const ACT_INTERPRETING_STS As Integer = GUIActivityTypes.ActivityInterpretingSTS
    Public Const ACT_VIDEOPAIRING As Integer = GUIActivityTypes.ActivityVideoVocabulary
End Class
