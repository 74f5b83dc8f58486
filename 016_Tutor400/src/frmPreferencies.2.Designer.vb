Partial Class frmPreferencies
    Inherits System.Windows.Forms.Form

    Friend WithEvents lnkWebFilePathEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkWebFilePath As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkStudCollPathEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkDocFolderEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkDocFolder As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkVocabFolder As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkVocabFolderEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkExamColFolderEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkExamColFolder As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkExamTestFolderEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkExamTestFolder As System.Windows.Forms.LinkLabel
    Friend WithEvents chkFileAlwaysShare As System.Windows.Forms.CheckBox
    Friend WithEvents chkCollectSplitChannels As System.Windows.Forms.CheckBox
    Friend WithEvents chkFileLaunchMode As System.Windows.Forms.CheckBox
    Friend WithEvents lnkSessionFolderEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkSessionFolder As System.Windows.Forms.LinkLabel
    Friend WithEvents chkBlockOtherBrowsers As System.Windows.Forms.CheckBox
    Friend WithEvents lnkInternetBrowser As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAppListPathEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkAppListPath As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlSystemConfig As System.Windows.Forms.Panel
    Friend WithEvents btnSystemConfig As System.Windows.Forms.Button
    Friend WithEvents lblSystemConfigCaption As System.Windows.Forms.Label
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents lblView As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents tmrStatus As System.Windows.Forms.Timer
    Friend WithEvents pnlActivity As System.Windows.Forms.Panel
    Friend WithEvents lblActivity As System.Windows.Forms.Label
    Friend WithEvents chkTutoringMinimized As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTutorThumbnail As System.Windows.Forms.Panel
    Friend WithEvents lblTutorThumbnail As System.Windows.Forms.Label
    Friend WithEvents lblThumbnailMax As System.Windows.Forms.Label
    Friend WithEvents lblThumbnailMin As System.Windows.Forms.Label
    Friend WithEvents thumbSlider As System.Windows.Forms.TrackBar
    Friend WithEvents chkUnicast As System.Windows.Forms.CheckBox
    Friend WithEvents rbWLANSlow As System.Windows.Forms.RadioButton
    Friend WithEvents rbLAN As System.Windows.Forms.RadioButton
    Friend WithEvents rbWLANFast As System.Windows.Forms.RadioButton
    Friend WithEvents rbMultipoint As System.Windows.Forms.RadioButton
    Friend WithEvents lblLANConntype As System.Windows.Forms.Label
    Friend WithEvents pnlExpandCollapse As System.Windows.Forms.Panel
    Friend WithEvents picExpandAll As System.Windows.Forms.PictureBox
End Class
