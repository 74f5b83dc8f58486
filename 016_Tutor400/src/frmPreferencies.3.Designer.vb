Partial Class frmPreferencies
    Inherits System.Windows.Forms.Form

    Friend WithEvents picCollapseAll As System.Windows.Forms.PictureBox
    Friend WithEvents lblDefCollType As System.Windows.Forms.Label
    Friend WithEvents rbVMA As System.Windows.Forms.RadioButton
    Friend WithEvents rbMff As System.Windows.Forms.RadioButton
    Friend WithEvents rbWav As System.Windows.Forms.RadioButton
    Friend WithEvents rbMP3 As System.Windows.Forms.RadioButton
    Friend WithEvents gbStudIdentification As System.Windows.Forms.GroupBox
    Friend WithEvents rbLoginName As System.Windows.Forms.RadioButton
    Friend WithEvents rbPCname As System.Windows.Forms.RadioButton
    Friend WithEvents chkViewAPExam As System.Windows.Forms.CheckBox
    Friend WithEvents lnkLogsRemove As System.Windows.Forms.LinkLabel
    Friend WithEvents tmrWaitMessage As System.Windows.Forms.Timer
    Friend WithEvents chkTEM8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTEM4 As System.Windows.Forms.CheckBox
    Friend WithEvents tmrThumbnail As System.Windows.Forms.Timer
    Friend WithEvents chkThumbSpacing As System.Windows.Forms.CheckBox
    Friend WithEvents lblRateDefault As System.Windows.Forms.Label
    Friend WithEvents PanelRateTBDefault As System.Windows.Forms.Panel
    Friend WithEvents lblRateFaster As System.Windows.Forms.Label
    Friend WithEvents lblRateSlower As System.Windows.Forms.Label
    Friend WithEvents lblSilenceDefault As System.Windows.Forms.Label
    Friend WithEvents lblSilenceMin As System.Windows.Forms.Label
    Friend WithEvents lblSilenceMax As System.Windows.Forms.Label
    Friend WithEvents PanelSilenceTBDefault As System.Windows.Forms.Panel
    Friend WithEvents chkVideoPairing As System.Windows.Forms.CheckBox
    Friend WithEvents chkDiscussion As System.Windows.Forms.CheckBox
    Friend WithEvents chkContentExercise As System.Windows.Forms.CheckBox
    Friend WithEvents chkListeningComprehension As System.Windows.Forms.CheckBox
    Friend WithEvents chkReadingPractice As System.Windows.Forms.CheckBox
    Friend WithEvents chkModelImitation As System.Windows.Forms.CheckBox
    Friend WithEvents chkRoundTable As System.Windows.Forms.CheckBox
    Friend WithEvents chkTelephone As System.Windows.Forms.CheckBox
    Friend WithEvents chkTutoring As System.Windows.Forms.CheckBox
    Friend WithEvents chkVocabularyTest As System.Windows.Forms.CheckBox
    Friend WithEvents chkPronunciationActivity As System.Windows.Forms.CheckBox
    Friend WithEvents chkExamActivity As System.Windows.Forms.CheckBox
    Friend WithEvents chkInterpretingSTSActivity As System.Windows.Forms.CheckBox
    Friend WithEvents lblSelectActivities As System.Windows.Forms.Label
    Friend WithEvents lnkRestart As System.Windows.Forms.LinkLabel
End Class
