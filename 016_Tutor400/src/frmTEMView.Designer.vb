<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTEMView
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTEMView))
        Me.ttip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblInfoText = New System.Windows.Forms.Label()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tmrStatus = New System.Windows.Forms.Timer(Me.components)
        Me.pnlDocument = New System.Windows.Forms.Panel()
        Me.lblDocumentRecordStatus = New System.Windows.Forms.Label()
        Me.lblDocumentReadStatus = New System.Windows.Forms.Label()
        Me.btnDocumentRecord = New System.Windows.Forms.CheckBox()
        Me.btnDocumentRead = New System.Windows.Forms.CheckBox()
        Me.lblDocumentRecord = New System.Windows.Forms.Label()
        Me.lblDocumentRead = New System.Windows.Forms.Label()
        Me.gbDocument = New System.Windows.Forms.GroupBox()
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.btnDocument = New System.Windows.Forms.Button()
        Me.lblDocument = New System.Windows.Forms.Label()
        Me.rbDocFile = New System.Windows.Forms.RadioButton()
        Me.rbDocManual = New System.Windows.Forms.RadioButton()
        Me.tmrAction = New System.Windows.Forms.Timer(Me.components)
        Me.pnlInstituteInfo = New System.Windows.Forms.Panel()
        Me.txtCollectPath = New System.Windows.Forms.TextBox()
        Me.lblCollectPath = New System.Windows.Forms.Label()
        Me.txtExamNr = New System.Windows.Forms.TextBox()
        Me.txtInstName = New System.Windows.Forms.TextBox()
        Me.lblExamNrCaption = New System.Windows.Forms.Label()
        Me.lblInstNameCaption = New System.Windows.Forms.Label()
        Me.pnlPlayer = New System.Windows.Forms.Panel()
        Me.lblPlayerRecordStatus = New System.Windows.Forms.Label()
        Me.lblPlayerPlayStatus = New System.Windows.Forms.Label()
        Me.btnPlayerRecord = New System.Windows.Forms.CheckBox()
        Me.btnPlayerPlay = New System.Windows.Forms.CheckBox()
        Me.lblPlayerRecord = New System.Windows.Forms.Label()
        Me.lblPlayerPlay = New System.Windows.Forms.Label()
        Me.tmrDocumentLaunch = New System.Windows.Forms.Timer(Me.components)
        Me.ilstIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlComment = New System.Windows.Forms.Panel()
        Me.lblCommentRecordStatus = New System.Windows.Forms.Label()
        Me.lblCommentPrepareStatus = New System.Windows.Forms.Label()
        Me.btnCommentRecord = New System.Windows.Forms.CheckBox()
        Me.btnCommentPrepare = New System.Windows.Forms.CheckBox()
        Me.lblCommentRecord = New System.Windows.Forms.Label()
        Me.lblCommentPrepare = New System.Windows.Forms.Label()
        Me.btnTalk = New System.Windows.Forms.CheckBox()
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlDocument.SuspendLayout()
        Me.gbDocument.SuspendLayout()
        Me.pnlInstituteInfo.SuspendLayout()
        Me.pnlPlayer.SuspendLayout()
        Me.pnlComment.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInfoText
        '
        Me.lblInfoText.Location = New System.Drawing.Point(35, 40)
        Me.lblInfoText.Name = "lblInfoText"
        Me.lblInfoText.Size = New System.Drawing.Size(461, 55)
        Me.lblInfoText.TabIndex = 13
        Me.lblInfoText.Text = "lblInfoText"
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblInfoText)
        Me.pnlTop.Controls.Add(Me.lblTitle)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(523, 98)
        Me.pnlTop.TabIndex = 13
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(21, 19)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(45, 13)
        Me.lblTitle.TabIndex = 12
        Me.lblTitle.Text = "lblTitle"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnOK.Location = New System.Drawing.Point(420, 11)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnTalk)
        Me.pnlBottom.Controls.Add(Me.lblStatus)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 494)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(523, 45)
        Me.pnlBottom.TabIndex = 12
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(12, 17)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(56, 13)
        Me.lblStatus.TabIndex = 6
        Me.lblStatus.Text = "lblStatus"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnCancel.Location = New System.Drawing.Point(324, 11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'tmrStatus
        '
        Me.tmrStatus.Interval = 3000
        '
        'pnlDocument
        '
        Me.pnlDocument.Controls.Add(Me.lblDocumentRecordStatus)
        Me.pnlDocument.Controls.Add(Me.lblDocumentReadStatus)
        Me.pnlDocument.Controls.Add(Me.btnDocumentRecord)
        Me.pnlDocument.Controls.Add(Me.btnDocumentRead)
        Me.pnlDocument.Controls.Add(Me.lblDocumentRecord)
        Me.pnlDocument.Controls.Add(Me.lblDocumentRead)
        Me.pnlDocument.Controls.Add(Me.gbDocument)
        Me.pnlDocument.Location = New System.Drawing.Point(12, 104)
        Me.pnlDocument.Name = "pnlDocument"
        Me.pnlDocument.Size = New System.Drawing.Size(484, 309)
        Me.pnlDocument.TabIndex = 16
        Me.pnlDocument.Visible = False
        '
        'lblDocumentRecordStatus
        '
        Me.lblDocumentRecordStatus.AutoSize = True
        Me.lblDocumentRecordStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDocumentRecordStatus.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblDocumentRecordStatus.Location = New System.Drawing.Point(169, 264)
        Me.lblDocumentRecordStatus.Name = "lblDocumentRecordStatus"
        Me.lblDocumentRecordStatus.Size = New System.Drawing.Size(154, 13)
        Me.lblDocumentRecordStatus.TabIndex = 21
        Me.lblDocumentRecordStatus.Text = "lblDocumentRecordStatus"
        '
        'lblDocumentReadStatus
        '
        Me.lblDocumentReadStatus.AutoSize = True
        Me.lblDocumentReadStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDocumentReadStatus.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblDocumentReadStatus.Location = New System.Drawing.Point(169, 191)
        Me.lblDocumentReadStatus.Name = "lblDocumentReadStatus"
        Me.lblDocumentReadStatus.Size = New System.Drawing.Size(143, 13)
        Me.lblDocumentReadStatus.TabIndex = 20
        Me.lblDocumentReadStatus.Text = "lblDocumentReadStatus"
        '
        'btnDocumentRecord
        '
        Me.btnDocumentRecord.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnDocumentRecord.Enabled = False
        Me.btnDocumentRecord.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDocumentRecord.Location = New System.Drawing.Point(9, 255)
        Me.btnDocumentRecord.Name = "btnDocumentRecord"
        Me.btnDocumentRecord.Size = New System.Drawing.Size(133, 30)
        Me.btnDocumentRecord.TabIndex = 19
        Me.btnDocumentRecord.Text = "btnDocumentRecord"
        Me.btnDocumentRecord.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDocumentRecord.UseVisualStyleBackColor = True
        '
        'btnDocumentRead
        '
        Me.btnDocumentRead.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnDocumentRead.Enabled = False
        Me.btnDocumentRead.Location = New System.Drawing.Point(9, 182)
        Me.btnDocumentRead.Name = "btnDocumentRead"
        Me.btnDocumentRead.Size = New System.Drawing.Size(133, 30)
        Me.btnDocumentRead.TabIndex = 18
        Me.btnDocumentRead.Text = "btnDocumentRead"
        Me.btnDocumentRead.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDocumentRead.UseVisualStyleBackColor = True
        '
        'lblDocumentRecord
        '
        Me.lblDocumentRecord.AutoSize = True
        Me.lblDocumentRecord.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDocumentRecord.Location = New System.Drawing.Point(9, 239)
        Me.lblDocumentRecord.Name = "lblDocumentRecord"
        Me.lblDocumentRecord.Size = New System.Drawing.Size(118, 13)
        Me.lblDocumentRecord.TabIndex = 17
        Me.lblDocumentRecord.Text = "lblDocumentRecord"
        '
        'lblDocumentRead
        '
        Me.lblDocumentRead.AutoSize = True
        Me.lblDocumentRead.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDocumentRead.Location = New System.Drawing.Point(9, 166)
        Me.lblDocumentRead.Name = "lblDocumentRead"
        Me.lblDocumentRead.Size = New System.Drawing.Size(107, 13)
        Me.lblDocumentRead.TabIndex = 16
        Me.lblDocumentRead.Text = "lblDocumentRead"
        '
        'gbDocument
        '
        Me.gbDocument.Controls.Add(Me.btnPreview)
        Me.gbDocument.Controls.Add(Me.btnDocument)
        Me.gbDocument.Controls.Add(Me.lblDocument)
        Me.gbDocument.Controls.Add(Me.rbDocFile)
        Me.gbDocument.Controls.Add(Me.rbDocManual)
        Me.gbDocument.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbDocument.Location = New System.Drawing.Point(0, 0)
        Me.gbDocument.Name = "gbDocument"
        Me.gbDocument.Size = New System.Drawing.Size(474, 140)
        Me.gbDocument.TabIndex = 3
        Me.gbDocument.TabStop = False
        Me.gbDocument.Text = "gbDocument"
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPreview.Location = New System.Drawing.Point(128, 105)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(42, 24)
        Me.btnPreview.TabIndex = 6
        Me.btnPreview.Text = "btnPreview"
        Me.btnPreview.UseVisualStyleBackColor = False
        '
        'btnDocument
        '
        Me.btnDocument.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDocument.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnDocument.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDocument.Location = New System.Drawing.Point(32, 105)
        Me.btnDocument.Name = "btnDocument"
        Me.btnDocument.Size = New System.Drawing.Size(90, 24)
        Me.btnDocument.TabIndex = 5
        Me.btnDocument.Text = "btnDocument"
        Me.btnDocument.UseVisualStyleBackColor = False
        '
        'lblDocument
        '
        Me.lblDocument.BackColor = System.Drawing.Color.White
        Me.lblDocument.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDocument.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDocument.Location = New System.Drawing.Point(32, 75)
        Me.lblDocument.Name = "lblDocument"
        Me.lblDocument.Size = New System.Drawing.Size(424, 23)
        Me.lblDocument.TabIndex = 2
        Me.lblDocument.Text = "lblDocument"
        Me.lblDocument.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbDocFile
        '
        Me.rbDocFile.AutoSize = True
        Me.rbDocFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbDocFile.Location = New System.Drawing.Point(15, 51)
        Me.rbDocFile.Name = "rbDocFile"
        Me.rbDocFile.Size = New System.Drawing.Size(70, 17)
        Me.rbDocFile.TabIndex = 1
        Me.rbDocFile.TabStop = True
        Me.rbDocFile.Text = "rbDocFile"
        Me.rbDocFile.UseVisualStyleBackColor = True
        '
        'rbDocManual
        '
        Me.rbDocManual.AutoSize = True
        Me.rbDocManual.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbDocManual.Location = New System.Drawing.Point(16, 28)
        Me.rbDocManual.Name = "rbDocManual"
        Me.rbDocManual.Size = New System.Drawing.Size(89, 17)
        Me.rbDocManual.TabIndex = 0
        Me.rbDocManual.TabStop = True
        Me.rbDocManual.Text = "rbDocManual"
        Me.rbDocManual.UseVisualStyleBackColor = True
        '
        'pnlInstituteInfo
        '
        Me.pnlInstituteInfo.Controls.Add(Me.txtCollectPath)
        Me.pnlInstituteInfo.Controls.Add(Me.lblCollectPath)
        Me.pnlInstituteInfo.Controls.Add(Me.txtExamNr)
        Me.pnlInstituteInfo.Controls.Add(Me.txtInstName)
        Me.pnlInstituteInfo.Controls.Add(Me.lblExamNrCaption)
        Me.pnlInstituteInfo.Controls.Add(Me.lblInstNameCaption)
        Me.pnlInstituteInfo.Location = New System.Drawing.Point(28, 210)
        Me.pnlInstituteInfo.Name = "pnlInstituteInfo"
        Me.pnlInstituteInfo.Size = New System.Drawing.Size(166, 110)
        Me.pnlInstituteInfo.TabIndex = 17
        Me.pnlInstituteInfo.Visible = False
        '
        'txtCollectPath
        '
        Me.txtCollectPath.Location = New System.Drawing.Point(16, 135)
        Me.txtCollectPath.Name = "txtCollectPath"
        Me.txtCollectPath.Size = New System.Drawing.Size(442, 20)
        Me.txtCollectPath.TabIndex = 4
        Me.txtCollectPath.Text = "txtCollectPath"
        '
        'lblCollectPath
        '
        Me.lblCollectPath.AutoSize = True
        Me.lblCollectPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCollectPath.Location = New System.Drawing.Point(13, 117)
        Me.lblCollectPath.Name = "lblCollectPath"
        Me.lblCollectPath.Size = New System.Drawing.Size(85, 13)
        Me.lblCollectPath.TabIndex = 5
        Me.lblCollectPath.Text = "lblCollectPath"
        '
        'txtExamNr
        '
        Me.txtExamNr.Location = New System.Drawing.Point(16, 83)
        Me.txtExamNr.Name = "txtExamNr"
        Me.txtExamNr.Size = New System.Drawing.Size(442, 20)
        Me.txtExamNr.TabIndex = 2
        Me.txtExamNr.Text = "txtExamNr"
        '
        'txtInstName
        '
        Me.txtInstName.Location = New System.Drawing.Point(16, 37)
        Me.txtInstName.Name = "txtInstName"
        Me.txtInstName.Size = New System.Drawing.Size(442, 20)
        Me.txtInstName.TabIndex = 0
        Me.txtInstName.Text = "txtInstName"
        '
        'lblExamNrCaption
        '
        Me.lblExamNrCaption.AutoSize = True
        Me.lblExamNrCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExamNrCaption.Location = New System.Drawing.Point(13, 67)
        Me.lblExamNrCaption.Name = "lblExamNrCaption"
        Me.lblExamNrCaption.Size = New System.Drawing.Size(106, 13)
        Me.lblExamNrCaption.TabIndex = 3
        Me.lblExamNrCaption.Text = "lblExamNrCaption"
        '
        'lblInstNameCaption
        '
        Me.lblInstNameCaption.AutoSize = True
        Me.lblInstNameCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstNameCaption.Location = New System.Drawing.Point(13, 21)
        Me.lblInstNameCaption.Name = "lblInstNameCaption"
        Me.lblInstNameCaption.Size = New System.Drawing.Size(116, 13)
        Me.lblInstNameCaption.TabIndex = 1
        Me.lblInstNameCaption.Text = "lblInstNameCaption"
        '
        'pnlPlayer
        '
        Me.pnlPlayer.Controls.Add(Me.lblPlayerRecordStatus)
        Me.pnlPlayer.Controls.Add(Me.lblPlayerPlayStatus)
        Me.pnlPlayer.Controls.Add(Me.btnPlayerRecord)
        Me.pnlPlayer.Controls.Add(Me.btnPlayerPlay)
        Me.pnlPlayer.Controls.Add(Me.lblPlayerRecord)
        Me.pnlPlayer.Controls.Add(Me.lblPlayerPlay)
        Me.pnlPlayer.Location = New System.Drawing.Point(28, 189)
        Me.pnlPlayer.Name = "pnlPlayer"
        Me.pnlPlayer.Size = New System.Drawing.Size(452, 209)
        Me.pnlPlayer.TabIndex = 18
        Me.pnlPlayer.Visible = False
        '
        'lblPlayerRecordStatus
        '
        Me.lblPlayerRecordStatus.AutoSize = True
        Me.lblPlayerRecordStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlayerRecordStatus.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblPlayerRecordStatus.Location = New System.Drawing.Point(176, 131)
        Me.lblPlayerRecordStatus.Name = "lblPlayerRecordStatus"
        Me.lblPlayerRecordStatus.Size = New System.Drawing.Size(130, 13)
        Me.lblPlayerRecordStatus.TabIndex = 15
        Me.lblPlayerRecordStatus.Text = "lblRetellRecordStatus"
        '
        'lblPlayerPlayStatus
        '
        Me.lblPlayerPlayStatus.AutoSize = True
        Me.lblPlayerPlayStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlayerPlayStatus.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblPlayerPlayStatus.Location = New System.Drawing.Point(176, 58)
        Me.lblPlayerPlayStatus.Name = "lblPlayerPlayStatus"
        Me.lblPlayerPlayStatus.Size = New System.Drawing.Size(115, 13)
        Me.lblPlayerPlayStatus.TabIndex = 14
        Me.lblPlayerPlayStatus.Text = "lblPlayerPlayStatus"
        '
        'btnPlayerRecord
        '
        Me.btnPlayerRecord.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnPlayerRecord.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPlayerRecord.Location = New System.Drawing.Point(16, 122)
        Me.btnPlayerRecord.Name = "btnPlayerRecord"
        Me.btnPlayerRecord.Size = New System.Drawing.Size(133, 30)
        Me.btnPlayerRecord.TabIndex = 5
        Me.btnPlayerRecord.Text = "btnPlayerRecord"
        Me.btnPlayerRecord.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPlayerRecord.UseVisualStyleBackColor = True
        '
        'btnPlayerPlay
        '
        Me.btnPlayerPlay.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnPlayerPlay.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPlayerPlay.Location = New System.Drawing.Point(16, 49)
        Me.btnPlayerPlay.Name = "btnPlayerPlay"
        Me.btnPlayerPlay.Size = New System.Drawing.Size(133, 30)
        Me.btnPlayerPlay.TabIndex = 4
        Me.btnPlayerPlay.Text = "btnPlayerPlay"
        Me.btnPlayerPlay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPlayerPlay.UseVisualStyleBackColor = True
        '
        'lblPlayerRecord
        '
        Me.lblPlayerRecord.AutoSize = True
        Me.lblPlayerRecord.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlayerRecord.Location = New System.Drawing.Point(16, 106)
        Me.lblPlayerRecord.Name = "lblPlayerRecord"
        Me.lblPlayerRecord.Size = New System.Drawing.Size(96, 13)
        Me.lblPlayerRecord.TabIndex = 3
        Me.lblPlayerRecord.Text = "lblPlayerRecord"
        '
        'lblPlayerPlay
        '
        Me.lblPlayerPlay.AutoSize = True
        Me.lblPlayerPlay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlayerPlay.Location = New System.Drawing.Point(16, 33)
        Me.lblPlayerPlay.Name = "lblPlayerPlay"
        Me.lblPlayerPlay.Size = New System.Drawing.Size(79, 13)
        Me.lblPlayerPlay.TabIndex = 1
        Me.lblPlayerPlay.Text = "lblPlayerPlay"
        '
        'tmrDocumentLaunch
        '
        Me.tmrDocumentLaunch.Interval = 2000
        '
        'ilstIcons
        '
        Me.ilstIcons.ImageStream = CType(resources.GetObject("ilstIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilstIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ilstIcons.Images.SetKeyName(0, "PlayHS.png")
        Me.ilstIcons.Images.SetKeyName(1, "RecordHS.png")
        Me.ilstIcons.Images.SetKeyName(2, "StopHS.png")
        Me.ilstIcons.Images.SetKeyName(3, "PauseHS.png")
        '
        'pnlComment
        '
        Me.pnlComment.Controls.Add(Me.lblCommentRecordStatus)
        Me.pnlComment.Controls.Add(Me.lblCommentPrepareStatus)
        Me.pnlComment.Controls.Add(Me.btnCommentRecord)
        Me.pnlComment.Controls.Add(Me.btnCommentPrepare)
        Me.pnlComment.Controls.Add(Me.lblCommentRecord)
        Me.pnlComment.Controls.Add(Me.lblCommentPrepare)
        Me.pnlComment.Location = New System.Drawing.Point(12, 115)
        Me.pnlComment.Name = "pnlComment"
        Me.pnlComment.Size = New System.Drawing.Size(491, 309)
        Me.pnlComment.TabIndex = 19
        Me.pnlComment.Visible = False
        '
        'lblCommentRecordStatus
        '
        Me.lblCommentRecordStatus.AutoSize = True
        Me.lblCommentRecordStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCommentRecordStatus.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblCommentRecordStatus.Location = New System.Drawing.Point(169, 120)
        Me.lblCommentRecordStatus.Name = "lblCommentRecordStatus"
        Me.lblCommentRecordStatus.Size = New System.Drawing.Size(148, 13)
        Me.lblCommentRecordStatus.TabIndex = 21
        Me.lblCommentRecordStatus.Text = "lblCommentRecordStatus"
        '
        'lblCommentPrepareStatus
        '
        Me.lblCommentPrepareStatus.AutoSize = True
        Me.lblCommentPrepareStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCommentPrepareStatus.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblCommentPrepareStatus.Location = New System.Drawing.Point(169, 47)
        Me.lblCommentPrepareStatus.Name = "lblCommentPrepareStatus"
        Me.lblCommentPrepareStatus.Size = New System.Drawing.Size(151, 13)
        Me.lblCommentPrepareStatus.TabIndex = 20
        Me.lblCommentPrepareStatus.Text = "lblCommentPrepareStatus"
        '
        'btnCommentRecord
        '
        Me.btnCommentRecord.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnCommentRecord.Enabled = False
        Me.btnCommentRecord.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCommentRecord.Location = New System.Drawing.Point(9, 111)
        Me.btnCommentRecord.Name = "btnCommentRecord"
        Me.btnCommentRecord.Size = New System.Drawing.Size(133, 30)
        Me.btnCommentRecord.TabIndex = 19
        Me.btnCommentRecord.Text = "btnCommentRecord"
        Me.btnCommentRecord.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCommentRecord.UseVisualStyleBackColor = True
        '
        'btnCommentPrepare
        '
        Me.btnCommentPrepare.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnCommentPrepare.Enabled = False
        Me.btnCommentPrepare.Location = New System.Drawing.Point(9, 38)
        Me.btnCommentPrepare.Name = "btnCommentPrepare"
        Me.btnCommentPrepare.Size = New System.Drawing.Size(133, 30)
        Me.btnCommentPrepare.TabIndex = 18
        Me.btnCommentPrepare.Text = "btnCommentPrepare"
        Me.btnCommentPrepare.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCommentPrepare.UseVisualStyleBackColor = True
        '
        'lblCommentRecord
        '
        Me.lblCommentRecord.AutoSize = True
        Me.lblCommentRecord.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCommentRecord.Location = New System.Drawing.Point(9, 95)
        Me.lblCommentRecord.Name = "lblCommentRecord"
        Me.lblCommentRecord.Size = New System.Drawing.Size(112, 13)
        Me.lblCommentRecord.TabIndex = 17
        Me.lblCommentRecord.Text = "lblCommentRecord"
        '
        'lblCommentPrepare
        '
        Me.lblCommentPrepare.AutoSize = True
        Me.lblCommentPrepare.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCommentPrepare.Location = New System.Drawing.Point(9, 22)
        Me.lblCommentPrepare.Name = "lblCommentPrepare"
        Me.lblCommentPrepare.Size = New System.Drawing.Size(115, 13)
        Me.lblCommentPrepare.TabIndex = 16
        Me.lblCommentPrepare.Text = "lblCommentPrepare"
        '
        'btnTalk
        '
        Me.btnTalk.Appearance = System.Windows.Forms.Appearance.Button
        Me.btnTalk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTalk.Location = New System.Drawing.Point(184, 11)
        Me.btnTalk.Name = "btnTalk"
        Me.btnTalk.Size = New System.Drawing.Size(126, 25)
        Me.btnTalk.TabIndex = 7
        Me.btnTalk.Text = "btnTalk"
        Me.btnTalk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTalk.UseVisualStyleBackColor = True
        '
        'frmTEMView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(523, 539)
        Me.Controls.Add(Me.pnlComment)
        Me.Controls.Add(Me.pnlDocument)
        Me.Controls.Add(Me.pnlPlayer)
        Me.Controls.Add(Me.pnlInstituteInfo)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTEMView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmTEMView"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlBottom.PerformLayout()
        Me.pnlDocument.ResumeLayout(False)
        Me.pnlDocument.PerformLayout()
        Me.gbDocument.ResumeLayout(False)
        Me.gbDocument.PerformLayout()
        Me.pnlInstituteInfo.ResumeLayout(False)
        Me.pnlInstituteInfo.PerformLayout()
        Me.pnlPlayer.ResumeLayout(False)
        Me.pnlPlayer.PerformLayout()
        Me.pnlComment.ResumeLayout(False)
        Me.pnlComment.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ttip As System.Windows.Forms.ToolTip
    Friend WithEvents lblInfoText As System.Windows.Forms.Label
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents tmrStatus As System.Windows.Forms.Timer
    Friend WithEvents tmrAction As System.Windows.Forms.Timer
    Friend WithEvents pnlDocument As System.Windows.Forms.Panel
    Friend WithEvents gbDocument As System.Windows.Forms.GroupBox
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnDocument As System.Windows.Forms.Button
    Friend WithEvents lblDocument As System.Windows.Forms.Label
    Friend WithEvents rbDocFile As System.Windows.Forms.RadioButton
    Friend WithEvents rbDocManual As System.Windows.Forms.RadioButton
    Friend WithEvents pnlInstituteInfo As System.Windows.Forms.Panel
    Friend WithEvents txtCollectPath As System.Windows.Forms.TextBox
    Friend WithEvents lblCollectPath As System.Windows.Forms.Label
    Friend WithEvents txtExamNr As System.Windows.Forms.TextBox
    Friend WithEvents txtInstName As System.Windows.Forms.TextBox
    Friend WithEvents lblExamNrCaption As System.Windows.Forms.Label
    Friend WithEvents lblInstNameCaption As System.Windows.Forms.Label
    Friend WithEvents pnlPlayer As System.Windows.Forms.Panel
    Friend WithEvents lblPlayerRecordStatus As System.Windows.Forms.Label
    Friend WithEvents lblPlayerPlayStatus As System.Windows.Forms.Label
    Friend WithEvents btnPlayerRecord As System.Windows.Forms.CheckBox
    Friend WithEvents btnPlayerPlay As System.Windows.Forms.CheckBox
    Friend WithEvents lblPlayerRecord As System.Windows.Forms.Label
    Friend WithEvents lblPlayerPlay As System.Windows.Forms.Label
    Friend WithEvents lblDocumentRecordStatus As System.Windows.Forms.Label
    Friend WithEvents lblDocumentReadStatus As System.Windows.Forms.Label
    Friend WithEvents btnDocumentRecord As System.Windows.Forms.CheckBox
    Friend WithEvents btnDocumentRead As System.Windows.Forms.CheckBox
    Friend WithEvents lblDocumentRecord As System.Windows.Forms.Label
    Friend WithEvents lblDocumentRead As System.Windows.Forms.Label
    Friend WithEvents tmrDocumentLaunch As System.Windows.Forms.Timer
    Friend WithEvents ilstIcons As System.Windows.Forms.ImageList
    Friend WithEvents pnlComment As System.Windows.Forms.Panel
    Friend WithEvents lblCommentRecordStatus As System.Windows.Forms.Label
    Friend WithEvents lblCommentPrepareStatus As System.Windows.Forms.Label
    Friend WithEvents btnCommentRecord As System.Windows.Forms.CheckBox
    Friend WithEvents btnCommentPrepare As System.Windows.Forms.CheckBox
    Friend WithEvents lblCommentRecord As System.Windows.Forms.Label
    Friend WithEvents lblCommentPrepare As System.Windows.Forms.Label
    Friend WithEvents btnTalk As System.Windows.Forms.CheckBox
End Class
